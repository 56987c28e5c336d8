''' <summary>
''' Keeps module-level state that other code in the program can reach directly.
''' </summary>
Module modPSW
    Friend clsUI As New clsPolesUI
    Friend _apiModel As PnWModel.clspnwmodel
    Friend FormLoading As Boolean = True
    Friend dv_constructions As New DataView
End Module
