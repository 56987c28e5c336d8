' Shared module state feeds SavetoDXF, which writes DXF group-code and value pairs through the
' inherited OutF writer. The expected order is InsertHeaders first, which writes a stored header
' resource, then CreateLayersforEachSegment. That method adds one layer entry per row of
' dt_segments, closes the table with ENDTAB, and writes a one-entry text style table. It then ends
' the section and opens ENTITIES, so anything written afterwards lands among the drawing entities.
Option Strict Off
Option Explicit On
Imports PnWModel.clspnwmodel
Imports clsProfileCommon.ProfileCommon
Imports Structures.PoleCommon
Imports clsProfileCommon.ProfileObjects
Imports clsPlanView.controls
Module modPlanView
    ''' <summary>
    ''' Must be filled before CreateLayersforEachSegment runs, and every row needs a "strainsect"
    ''' column.
    ''' </summary>
    Friend dt_segments As DataTable
    Friend dt_profpoles As DataTable
    Friend ProfileCommon As clsProfileCommon.ProfileCommon
    Friend DXFFilename As String
    Friend ApiM As PnWModel.clspnwmodel
    Friend groundline_planview As New GroundObject
End Module

Friend Class SavetoDXF
    Inherits clsDXF.clsDXF
    Public DoDXF As Boolean
    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub InsertHeaders()
        Try
            OutF.WriteLine(My.Resources.dxfhead_cct_layers)
        Catch exs As Exception
            ' Errors are shown in a message box titled with the method name, and writing carries
            ' on.
            MsgBox(exs.Message, vbInformation, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub

    Friend Sub CreateLayersforEachSegment()
        Try
            Dim laycolor As String
            Dim lyr As String
            For Each R As DataRow In dt_segments.Rows
                ' The value names the layer, so a strainsect of 3 gives "3_CCTS". Repeated values
                ' produce repeated layer entries.
                laycolor = R.Item("strainsect")

                ' Each record has code 0 for the LAYER entity, 2 for the name, 70 for flags, 62
                ' for colour number 2 and 6 for the linetype.
                OutF.WriteLine(0)
                OutF.WriteLine("Layer")

                OutF.WriteLine(2)
                lyr = laycolor & "_CCTS"
                OutF.WriteLine(lyr)

                OutF.WriteLine(70)
                OutF.WriteLine(0)

                OutF.WriteLine(62)
                OutF.WriteLine(2)

                OutF.WriteLine(6)
                OutF.WriteLine("CONTINUOUS")
            Next

            OutF.WriteLine(0)
            OutF.WriteLine("ENDTAB")

            ' --- This section creates the text style table
            ' -----so the guy tables will scale correctly.
            Dim str1_mfont As String
            ' The option value, or "isocp" by default, serves as both the style name (code 2) and
            ' the font file (code 3).
            str1_mfont = GetPnWOpt("dxf", "font", "isocp")
            OutF.WriteLine("  0")
            OutF.WriteLine("TABLE")
            OutF.WriteLine("  2")
            OutF.WriteLine("STYLE")
            OutF.WriteLine(" 70")
            OutF.WriteLine("     1")
            OutF.WriteLine("  0")
            OutF.WriteLine("STYLE")
            OutF.WriteLine("  2")
            OutF.WriteLine(str1_mfont)
            OutF.WriteLine(" 70")
            OutF.WriteLine("     0")
            ' A fixed height of 0.0 lets each text entity set its own height; 41 is the width
            ' factor and 50 the oblique angle.
            OutF.WriteLine(" 40")
            OutF.WriteLine("0.0")
            OutF.WriteLine(" 41")
            OutF.WriteLine("1.0")
            OutF.WriteLine(" 50")
            OutF.WriteLine("0.0")
            OutF.WriteLine(" 71")
            OutF.WriteLine("     0")
            OutF.WriteLine(" 42")
            OutF.WriteLine("0.2")
            OutF.WriteLine("  3")
            OutF.WriteLine(str1_mfont)
            OutF.WriteLine("  4")
            OutF.WriteLine("")

            OutF.WriteLine("  0")
            OutF.WriteLine("ENDTAB")

            OutF.WriteLine(0)
            OutF.WriteLine("ENDSEC")
            OutF.WriteLine(0)
            OutF.WriteLine("SECTION")
            OutF.WriteLine(2)
            OutF.WriteLine("ENTITIES")

        Catch exs As Exception
            ' Unlike InsertHeaders, this closes the output and rethrows, so the caller sees the
            ' failure.
            OutF.Close()
            Throw
        End Try
    End Sub
End Class
