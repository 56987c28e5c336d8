Imports Structures
Public Class clsGlobalVariables : Inherits WPFFormsOpen
    'API--can return a value from here
    Public TrialMode As Boolean
    Public LicenceFileValues As Collection = New Collection
    ' uand can set a value here
    Public bRunSilent As Boolean '-- don't show message boxes unless an error occurs

    '--Singleton for global values 
    Private Shared _thisInstance As clsGlobalVariables

    Protected Sub New()
    End Sub

    ''' <summary>
    ''' Created on the first call and returned thereafter; the Protected constructor keeps code
    ''' outside this class and its subclasses from making another.
    ''' </summary>
    Public Shared Function GetSingleton() As clsGlobalVariables
        If IsNothing(_thisInstance) Then _thisInstance = New clsGlobalVariables

        Return _thisInstance
    End Function

End Class


Public Class WPFFormsOpen
    Public PoleStrengthClose As Boolean '--if WPF forms are open
    Public OptionsClose As Boolean
    Public LibraryClose As Boolean

End Class
