' Loads tip-load data into the form from a file the user picks or drops, and exposes flags that a
' calling form sets or reads. A path reaches OpenTiploadFile, which chooses the format by
' extension. A .pnwx file is read as text, re-encoded as UTF-8 and passed as a MemoryStream to the
' stream overload of OpenTiploadFile. A .pnw file is read through an INI reader in one of two key
' layouts, chosen by its "limitstate" entry, and fills dt_Tip, the stay text boxes and, in one
' layout, a pole type row. Unless merging, the table and form are cleared first and the file joins
' the recent-files list; LoadDataTables separately refreshes CondsDB and walks the shared
' Poles_Table.
Option Compare Text
Option Explicit On
Imports System.Data.OleDb
Imports System.IO
Partial Public Class frmTipLoad
    Inherits System.Windows.Forms.Form

    Dim CondSource As New AutoCompleteStringCollection

    ''' <summary>
    ''' Recent-file list built in New on the File menu with room for ten entries; OpenTiploadFile
    ''' adds to it only on a full open, never on a merge.
    ''' </summary>
    Public WithEvents m_MruList As PNWCommon.MruList
    ''' <summary>
    ''' Created with the form, so SavedStream never returns Nothing even before anything is written
    ''' to it.
    ''' </summary>
    Private mSavedStream As New MemoryStream

    ''' <summary>
    ''' Replaced as a whole by LoadDataTables, so any references taken before that call keep the old
    ''' collection.
    ''' </summary>
    Friend CondsDB As New Collection
    Private loadsect() As String = {"loading1", "loading2", "loading3", "loading4", "loading5", "loading6", "loading7"}

    Dim BS1 As New BindingSource
    Dim dt_type As New DataTable
    Dim bRound As Boolean = True
    ''' <summary>
    ''' Twelve display captions, one per tip column, in the order the grid shows them.
    ''' </summary>
    Dim cols_headers() As String = {"Include", "Circuit ID", "Conductor Code", "Number of Conductors", "Attachment Height", "Span Length", _
                                    "MES", "Vertical height", "Section length", "Direction", "Ice loading factor", "Tension"}
    'these for loading save info
    Dim LoadNames As New Collection

    ''' <summary>
    ''' The getter always hands back the stream created with the form; the setter leaves at once, so
    ''' an assigned stream is not stored.
    ''' </summary>
    Public Property SavedStream() As MemoryStream
        Get
            Return mSavedStream
        End Get
        Set(ByVal value As MemoryStream)
            Exit Property
        End Set
    End Property

    ''' <summary>
    ''' Untyped, so the setter converts with CBool and throws on values that cannot become a
    ''' Boolean; True shows the save-to-profile menu item, but False does not hide it again.
    ''' </summary>
    Public Property OpenedFromProfilePoles()
        Get
            Return mOpenedfromProfilePoles
        End Get
        Set(ByVal value)
            mOpenedfromProfilePoles = CBool(value)
            If mOpenedfromProfilePoles = True Then
                SaveDataToProfileToolStripMenuItem.Visible = True
            End If
        End Set
    End Property

    ''' <summary>
    ''' Read-only view of a flag kept in a field outside this file, so callers can tell after the
    ''' form closes whether the save-to-profile command was used.
    ''' </summary>
    Public ReadOnly Property UserClickedSaveDataToProfiler() As Boolean
        Get
            Return mUserCLickedSaveDatatoProfiler
        End Get
    End Property
    Public ReadOnly Property HTMLpanelText() As String
        Get
            Return mHTMLpanelText
        End Get
    End Property

    ''' <summary>
    ''' The getter returns False whatever was set; the setter only records the value in
    ''' mRunTipSilent for other code to read.
    ''' </summary>
    Public Property RunSilent() As Boolean
        Get
            Return False
        End Get
        Set(ByVal Value As Boolean)
            mRunTipSilent = Value
        End Set
    End Property
    ''' <summary>
    ''' Same pattern as RunSilent: reads give False, writes go to mTipReportsfromProfile.
    ''' </summary>
    Public Property TipReportsfromProfile() As Boolean
        Get
            Return False
        End Get
        Set(ByVal Value As Boolean)
            mTipReportsfromProfile = Value
        End Set
    End Property

    ''' <summary>
    ''' InitializeComponent must run first, because the MRU list attaches to FileToolStripMenuItem
    ''' and the OpenedFromProfilePoles setter touches a menu item; any failure is shown in a message
    ''' box, and the form can be left partly set up.
    ''' </summary>
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        Try
            InitializeComponent()
            ' Add any initialization after the InitializeComponent() call.
            m_MruList = New PNWCommon.MruList(APP_NAME, Me.FileToolStripMenuItem, 10)
            OpenedFromProfilePoles = False
            mRunTipSilent = False
            mTipReportsfromProfile = False
            SetupForm()
        Catch ex As Exception
            MsgBox(ex.Message, , " tipload New")
        End Try
    End Sub
    ''' <summary>
    ''' Returns True unless the outer block fails; a bad pole row is reported and skipped without
    ''' changing the result.
    ''' </summary>
    Public Function LoadDataTables() As Boolean
        LoadDataTables = True
        Dim newparm As New Structures.modStructures.StructParameters
        Try
            ' Replaces the conductor collection before the pole table is read, so it is refreshed
            ' even when no pole table exists.
            CondsDB = PNWCommon.modVarious.ExtractCondsInfoFromCollection
            If BririRex.clsBririRex.PolesTableExists Then
                For Each poletyperow As DataRow In BririRex.clsBririRex.Poles_Table.Rows
                    Try

                        ' A fresh StructParameters per row, so fields left unset by a
                        ' geometry-True row do not carry values from the previous row.
                        newparm = New Structures.modStructures.StructParameters
                        newparm.code = CStr(poletyperow("code"))
                        Debug.Print("loadconds pole code {0}", newparm.code)
                        newparm.defHeight = CSng(poletyperow("defheight"))
                        newparm.defLength = CSng(poletyperow("deflength"))
                        newparm.defSunk1 = CSng(poletyperow("defsunk1"))
                        newparm.diamAvLong = CSng(poletyperow("diamavlong"))
                        newparm.geometry = CBool(poletyperow("geometry"))
                        ' diamavtrans is read only when geometry is False; for geometry-True rows
                        ' that column is never read and cannot raise a conversion error.
                        If Not newparm.geometry Then
                            newparm.diamAvTrans = CSng(poletyperow("diamavtrans"))
                        End If
                    Catch ex As Exception
                        ' The message names the failing pole code, and the loop moves on to the
                        ' next row.
                        MsgBox("Error preparing database, pole " & poletyperow("code") & CR & ex.Message, MsgBoxStyle.Information, "LoadDataTables")
                    End Try
                Next
            End If
        Catch ex As Exception
            LoadDataTables = False
            MsgBox("Error on Loadconds" & CR & ex.Message, MsgBoxStyle.Information, "LoadDataTables")
        End Try
    End Function

    ''' <summary>
    ''' Without setting Effect here the drop is refused and DragDrop never fires; only file drops
    ''' are accepted.
    ''' </summary>
    Private Sub frmtipload_DragEnter(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Me.DragEnter
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            e.Effect = DragDropEffects.All
        End If
    End Sub

    Private Sub frmtipload_DragDrop(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Me.DragDrop
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            Dim MyFiles() As String
            ' Assign dragged items to the array
            MyFiles = CType(e.Data.GetData(DataFormats.FileDrop), String())
            ' Takes the text after the last dot; with Option Compare Text "Job.PNWX" gives "PNWX",
            ' which still matches. Only the first dropped file is used.
            Dim ext As String = MyFiles(0).Substring(MyFiles(0).LastIndexOf(".") + 1)
            If ext = "pnwx" Or ext = "pnw" Then
                OpenTiploadFile(MyFiles(0))
            Else
            End If
        End If
    End Sub
    ''' <summary>
    ''' An empty name opens a file dialog; Mergeonly keeps the existing rows and form fields and
    ''' appends the file's cables to dt_Tip.
    ''' </summary>
    Public Sub OpenTiploadFile(Optional ByVal sFilename As String = "", Optional ByVal Mergeonly As Boolean = False)
        Dim filename As String


        Dim thisrow As DataRow
        Dim indx As Short
        Dim value As String

        Dim i As Short
        Dim FileType As Short

        Try
            If sFilename <> "" Then
                filename = sFilename
                ' Preset for a passed-in name and then overwritten by the extension check below; a
                ' chosen name with another extension keeps this value and is treated as .pnwx.
                FileType = 1
            Else

                With Me.OpenFileDialog1


                    .Filter = "PnW 7 file (*.pnwx)|*.pnwx|PnW 6 file (*.pnw)|*.pnw"
                    .FileName = ""
                    .CheckFileExists = True
                    Dim dialogres As DialogResult = .ShowDialog()
                    If dialogres <> Windows.Forms.DialogResult.OK Then
                        Exit Sub
                    End If
                    filename = .FileName

                End With
            End If

            ' Select Case follows Option Compare Text, so ".PNW" and ".pnw" pick the same type.
            Select Case System.IO.Path.GetExtension(filename)
                Case ".pnwx" : FileType = 1
                Case ".pnw" : FileType = 2
            End Select

            If filename <> "" Then
                ' A full open clears both the table and the form fields; a merge leaves them as
                ' they are.
                If Not Mergeonly Then
                    dt_Tip.Rows.Clear()
                    Clear()
                End If
                ' Raised for the whole load and lowered only after AcceptChanges, so code that
                ' reads this flag can tell loading from user edits.
                bJustClearing = True
                Select Case FileType


                    Case 1
                        ' The whole file is read as text, converted to UTF-8 bytes and passed as a
                        ' MemoryStream, which selects the stream overload with the same Mergeonly
                        ' setting.
                        Dim sr As System.IO.StreamReader = New StreamReader(filename)
                        Dim inpstring As String = sr.ReadToEnd
                        sr.Close()
                        Dim bytearray() As Byte = System.Text.Encoding.UTF8.GetBytes(inpstring)
                        Dim tmpms As New MemoryStream(bytearray)
                        OpenTiploadFile(tmpms, Mergeonly)
                    Case 2
                        Dim opini As New PNWCommon.IniReader(filename)
                        ' file is version 6.13 or higher
                        'sections are structures, general, tip loads, section filters named by types

                        Dim useTable As Boolean = CBool(api.GetPnWOpt("profiler", "usetable", False))

                        ' The version must have at least two dot-separated parts; "6.13" gives 6
                        ' and 13 and is accepted, while "6.9" and "7.0" are rejected, and a
                        ' one-part value fails on v(1) and is caught below.
                        value = opini.ReadString("general", "version")
                        Dim v() As String = value.Split(CChar("."))
                        Dim VALUE_ As String = opini.ReadString("general", "limitstate", "no") 'which limit state was used, from file, if pnw 6.13 or higher

                        ' Only 6.13 and later 6.x files continue; the conductor read from the file
                        ' is applied before either layout is parsed.
                        If CShort(v(0)) = 6 And CShort(v(1)) >= 13 Then

                            'read the conductor from file
                            ' for v7 files have to extract

                            GetCondFromv6(opini, CShort(opini.ReadString("general", "cond", "-1")))


                            ' In this layout every key is the two-digit cable number followed by a
                            ' name, e.g. cable 3 with column "MES" reads key "03MES".
                            If VALUE_ = "yes" Then 'then the old method of two sections for each cable
                                If Not Mergeonly Then
                                    Me.txtID.Text = opini.ReadString("misc", "1")
                                    Me.txtHt.Text = opini.ReadString("misc", "3")
                                    Me.txtLength.Text = opini.ReadString("misc", "2")
                                    Me.txtSunk.Text = opini.ReadString("misc", "4")
                                    Me.txtAveDiam.Text = opini.ReadString("misc", "5")
                                    cmbPoles.Text = opini.ReadString("misc", "struct")
                                End If
                                ' The cable count comes from misc key 7, and the loop counts from
                                ' 1 to match the two-digit key prefix.
                                Dim NumCables As Short = CShort(opini.ReadString("misc", "7"))

                                For i = 1 To NumCables
                                    value = opini.ReadString("tip", Format(i, "00") & "Stay")
                                    ' A stay cable fills the stay controls instead of adding a
                                    ' table row; on a merge it is skipped, so the current stay
                                    ' values stay in place.
                                    If value = "Y" Then
                                        If Not Mergeonly Then
                                            value = opini.ReadString("tip", Format(i, "00") & "Include")
                                            If value = "Y" Then
                                                Me.chkStay.Checked = True
                                            Else : Me.chkStay.Checked = False
                                            End If
                                            value = opini.ReadString("tip", Format(i, "00") & "Angle")
                                            Me.txtStDir.Text = value
                                            value = opini.ReadString("tip", Format(i, "00") & "Num Conductors")
                                            Me.txtStGnd.Text = value
                                            value = opini.ReadString("tip", Format(i, "00") & "Attach Ht")
                                            Me.txtStHt.Text = value
                                        End If
                                    Else
                                        ' Each non-stay cable adds one row, and every dt_Tip
                                        ' column is looked up by its own column name as the key
                                        ' suffix.
                                        thisrow = dt_Tip.Rows.Add
                                        For indx = 0 To dt_Tip.Columns.Count - 1
                                            value = opini.ReadString("tip", Format(i, "00") & dt_Tip.Columns.Item(indx).ColumnName)
                                            Select Case dt_Tip.Columns.Item(indx).ColumnName
                                                Case "include"
                                                    If value = "Y" Then
                                                        thisrow.Item(indx) = True
                                                    Else : thisrow.Item(indx) = False
                                                    End If
                                                ' The ice factor is always set to 1, whatever the
                                                ' file holds.
                                                Case "iceperc"
                                                    thisrow.Item(indx) = 1
                                                ' A blank or zero section length takes the row's
                                                ' span length at this moment, so it relies on the
                                                ' span length column being filled earlier in the
                                                ' loop.
                                                Case "sectlen"
                                                    'if its blank, put in spanlength
                                                    If Trim(value) = "" OrElse CDbl(value) = 0.0 Then value = CStr(thisrow.Item("span length"))
                                                    thisrow.Item(indx) = value
                                                ' Sets both the tension type and its value; the
                                                ' profiler "usetable" option chooses whether the
                                                ' "Table Value" or the "%CBL" entry is read.
                                                Case "tenstype"
                                                    If useTable Then

                                                        thisrow.Item("tenstype") = "Table"
                                                        thisrow.Item("tensvalue") = opini.ReadString("tip", Format(i, "00") & "Table Value")
                                                    Else
                                                        thisrow.Item("tenstype") = "%CBL"
                                                        thisrow.Item("tensvalue") = opini.ReadString("tip", Format(i, "00") & "%CBL")

                                                    End If
                                                ' Any other column gets the raw string; if the
                                                ' column cannot accept it, the error is swallowed
                                                ' and the column keeps its default.
                                                Case Else
                                                    Try
                                                        thisrow.Item(indx) = value
                                                    Catch ex As Exception

                                                    End Try
                                            End Select
                                        Next
                                    End If
                                Next i
                                ' After all cables are read, the pole type stored in the file's
                                ' struc section is offered to the pole table.
                                Loadv6PoleTypes(opini)
                            ElseIf VALUE_ = "no" Then
                                If Not Mergeonly Then
                                    Me.txtID.Text = opini.ReadString("misc", "1")
                                    Me.txtHt.Text = opini.ReadString("misc", "3")
                                    Me.txtLength.Text = opini.ReadString("misc", "2")
                                    Me.txtSunk.Text = opini.ReadString("misc", "4")
                                    Me.txtAveDiam.Text = opini.ReadString("misc", "5")
                                    cmbPoles.Text = opini.ReadString("misc", "struct")
                                End If
                                ' In this layout each cable takes 33 numbered keys, and a field's
                                ' key is the cable index times 33 plus the field's offset.
                                Dim NumCables As Short = CShort(opini.ReadString("misc", "7"))
                                ' Maps a column name to its offset within a cable's 33-key block;
                                ' Collection key lookups ignore case.
                                Dim colnames As New Collection
                                colnames.Add(4, "Circuit ID")
                                colnames.Add(5, "Angle")
                                colnames.Add(7, "Conductor")
                                colnames.Add(8, "Num Conductors")
                                colnames.Add(9, "Attach Ht")
                                colnames.Add(11, "Span Length")
                                colnames.Add(14, "MES")
                                colnames.Add(29, "vertical")
                                For i = 0 To NumCables - 1
                                    ' Offset 6 marks a stay; for the cable with index 2 the flag
                                    ' is key 72.
                                    value = opini.ReadString("tip", (i * 33 + 6).ToString) ' indicates a guy
                                    If value = "Y" Then
                                        If Not Mergeonly Then
                                            ' Stay fields use fixed offsets: 1 include, 5
                                            ' direction, 8 number of conductors, 9 attachment
                                            ' height.
                                            value = opini.ReadString("tip", (i * 33 + 1).ToString)
                                            If value = "Y" Then
                                                Me.chkStay.Checked = True
                                            Else : Me.chkStay.Checked = False
                                            End If
                                            value = opini.ReadString("tip", (i * 33 + 5).ToString)
                                            Me.txtStDir.Text = value
                                            value = opini.ReadString("tip", (i * 33 + 8).ToString)
                                            Me.txtStGnd.Text = value
                                            value = opini.ReadString("tip", (i * 33 + 9).ToString)
                                            Me.txtStHt.Text = value
                                        End If
                                    Else
                                        thisrow = dt_Tip.Rows.Add
                                        For indx = 0 To dt_Tip.Columns.Count - 1
                                            If colnames.Contains(dt_Tip.Columns.Item(indx).ColumnName) Then
                                                ' Example: the cable with index 2 and the "Span
                                                ' Length" column (offset 11) reads key 2 * 33 + 11 =
                                                ' 77.
                                                value = opini.ReadString("tip", (i * 33 + colnames(dt_Tip.Columns.Item(indx).ColumnName)).ToString)
                                                thisrow.Item(indx) = value
                                            Else
                                                Select Case dt_Tip.Columns.Item(indx).ColumnName
                                                    Case "include"
                                                        value = opini.ReadString("tip", (i * 33 + 1).ToString)
                                                        If value = "Y" Then
                                                            thisrow.Item(indx) = True
                                                        Else : thisrow.Item(indx) = False
                                                        End If
                                                    Case "iceperc"
                                                        thisrow.Item(indx) = 1
                                                    ' Here the section length is always copied from the
                                                    ' span length already in the row, with no blank
                                                    ' check.
                                                    Case "sectlen"
                                                        'if its blank, put in spanlength
                                                        thisrow.Item(indx) = thisrow.Item("span length")

                                                    ' The table tension value sits at offset 20 and the
                                                    ' %CBL value at offset 18 within each cable's block.
                                                    Case "tenstype"
                                                        If useTable Then
                                                            thisrow.Item("tenstype") = "Table"
                                                            thisrow.Item("tensvalue") = opini.ReadString("tip", (i * 33 + 20).ToString)
                                                        Else
                                                            thisrow.Item("tenstype") = "%CBL"
                                                            thisrow.Item("tensvalue") = opini.ReadString("tip", (i * 33 + 18).ToString)

                                                        End If
                                                End Select
                                            End If
                                        Next
                                    End If
                                Next i
                            Else
                                ' Reached when limitstate is neither "yes" nor "no"; nothing
                                ' further is read.
                                MsgBox("This file cannot be opened", MsgBoxStyle.Information, "Tipload")
                            End If
                        Else
                            ' Reached for files whose version is not 6.x or is below 6.13.
                            MsgBox("This file cannot be opened", MsgBoxStyle.Information, "Tipload")
                        End If


                End Select
                ' Merged files are kept off the recent-files list.
                If Not Mergeonly Then
                    m_MruList.Add(filename)
                End If
                ' Marks every loaded row as unchanged, so the loaded data does not count as user
                ' edits.
                dt_Tip.AcceptChanges()
                bJustClearing = False
            End If
        Catch ex As Exception
            ' Reports the last loop counter, column and value read; for .pnwx files these are just
            ' their starting values, since the stream overload does the parsing.
            MsgBox("Error in Load" & CR & ex.Message & CR & "record " & CStr(i) & CR & "column " & dt_Tip.Columns.Item(indx).ColumnName & CR & "s1=" & value, MsgBoxStyle.Critical, "Load file")
        End Try

    End Sub
    ''' <summary>
    ''' Builds one pole type row from the file's struc section and hands it to
    ''' AddPoleTypeIfNotThere; any failure is shown under this method's name and the row is dropped.
    ''' </summary>
    Private Sub Loadv6PoleTypes(ByVal opini As PNWCommon.IniReader)

        Dim savecols() As String = New String() {"code", "defLength", "soilType", "defSunk1", "defSunk2", "defSunk3", _
                                                 "defSunk4", "defHeight", "material", "weightTotal", "widthLong", _
                                                 "widthTrans", "diamTipLong", "diamTipTrans", "diamAvLong", "diamAvTrans", _
                                                 "diamGLLong", "diamGLTrans", "diamButtLong", "diamButtTrans", "limitLong", _
                                                 "limitDownload", "setName", "maxDevAngle", "geometry"}
        Try
            Dim value As String
            ' NewRow gives a detached row with the pole table's schema; nothing is added here.
            Dim thisrow As DataRow = BririRex.clsBririRex.Poles_Table.NewRow
            For Each skey As String In savecols
                value = opini.ReadString("struc", skey, "")

                ' Only "0" maps to True; any other text, including a missing key read as "", gives
                ' False.
                If skey = "geometry" Then
                    If value = "0" Then
                        thisrow.Item(skey) = True
                    Else
                        thisrow.Item(skey) = False
                    End If
                Else
                    ' The string is converted to the column's type on assignment; a value that
                    ' cannot convert throws and is caught below, so the row is not added.
                    thisrow.Item(skey) = value 'is string
                End If
            Next

            'deal with the ultimate termination
            value = opini.ReadString("struc", "limitLong", "")
            ' limitLong is a comma list whose third item becomes limitultimate, e.g. "10,20,30"
            ' gives "30"; with fewer than three items it becomes "0".
            Dim vArr() As String = Split(value, ",")
            thisrow.Item("limitultimate") = If(vArr.Length > 2, vArr(2), "0")
            value = opini.ReadString("struc", "limitDownload", "")
            vArr = Split(value, ",")
            ' limitDownload follows the same rule as limitLong: its third comma item becomes
            ' limitdownult, otherwise "0".
            thisrow.Item("limitdownult") = If(vArr.Length > 2, vArr(2), "0")
            'now make sure this pole isn't already in the table
            AddPoleTypeIfNotThere(thisrow)

        Catch ex As Exception
            ' The message title is the running method's name, taken through reflection.
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try


    End Sub

End Class
