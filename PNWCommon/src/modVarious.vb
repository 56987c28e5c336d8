''' <summary>
''' Flags, types and helpers shared by the modules.
''' </summary>
Public Module modVarious

    ''' <summary>
    ''' True when the program runs in trial mode (set by the start's licence check and by the
    ''' activation window); modules then withhold saving, printing and exports. It is the model's
    ''' flag under the name these modules read.
    ''' </summary>
    Public Property TrialMode As Boolean
        Get
            Return PnWModel.GlobalProperties.Trialmode
        End Get
        Set(value As Boolean)
            PnWModel.GlobalProperties.Trialmode = value
        End Set
    End Property

    ''' <summary>
    ''' The text of a saved XML file kept in a collection under its ID (a pole, circuit or segment),
    ''' with the values read from it.
    ''' </summary>
    Public Structure XMLfilecontents
        Public ID As String
        Public filecontents As String
        Public aDict As Dictionary(Of String, Object)
    End Structure

    ''' <summary>
    ''' Copies the part of the screen showing the form's client area from (Left, Top), Width by
    ''' Height pixels, into a temporary .png file and returns its path.
    ''' </summary>
    Public Function CopyScreen(frm As Form, Height As Integer, Width As Integer, Left As Integer, Top As Integer) As String
        Dim fileName As String = Path.GetTempFileName & ".png"
        Using bmp As New Bitmap(Width, Height)
            Using g As Graphics = Graphics.FromImage(bmp)
                g.CopyFromScreen(frm.PointToScreen(New Point(Left, Top)), Point.Empty, bmp.Size)
            End Using
            bmp.Save(fileName, Imaging.ImageFormat.Png)
        End Using
        Return fileName
    End Function

    ''' <summary>
    ''' Writes the whole stream to the file as text; the work is done by APICommon.
    ''' </summary>
    Public Sub SaveAstreamToAfile(sFile As String, mems As MemoryStream)
        APICommon.clsAPICommon.SaveAstreamToAfile(sFile, mems)
    End Sub

    ''' <summary>
    ''' A copy of the conductor database keyed by conductor code (see
    ''' PnWModel.DataTablesFunctions.ExtractCondsInfoFromCollection).
    ''' </summary>
    Public Function ExtractCondsInfoFromCollection() As Collection
        Return New PnWModel.DataTablesFunctions().ExtractCondsInfoFromCollection()
    End Function

End Module
