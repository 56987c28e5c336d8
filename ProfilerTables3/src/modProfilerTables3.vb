''' <summary>
''' Keeps the program's shared module-level data: one DataSet created when the module loads, eleven
''' DataTable fields left Nothing until something assigns them, four of them WithEvents so their
''' events can be handled, and two Collections.
''' </summary>
Public Module modProfilerTables3


    Public ds_Prof As New System.Data.DataSet
    Public dt_seg_attpt As System.Data.DataTable
    Public WithEvents dt_ground As System.Data.DataTable
    Public WithEvents dt_constr As System.Data.DataTable
    Public WithEvents dt_profpoles As System.Data.DataTable
    Public WithEvents dt_segments As System.Data.DataTable
    Public dt_seg_temps As System.Data.DataTable
    Public dt_conds As System.Data.DataTable
    Public dt_CCTs As System.Data.DataTable
    Public dt_remarks As System.Data.DataTable
    Public dt_cctLabels As System.Data.DataTable
    Public dt_profobject As System.Data.DataTable

    Public PolesDet As New Collection
    Public collImages As New Collection

End Module
