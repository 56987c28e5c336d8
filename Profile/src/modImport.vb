' Lets the user pick a ground import plug-in from DLLs named import_* in the application folder,
' then copies the tables it returns into the shared profile tables. LoadGnd finds each plug-in's
' GroundImport type by reflection and lists its description. It then creates a fresh instance of
' the chosen plug-in and runs its import, after which LoadMoreTemperatureConditions pads each
' segment to four temperature conditions. LoadGnd returns True only when an import produced data.
Option Compare Text

Module modImport
    Friend Function LoadGnd() As Boolean

        Dim sFN As String
        Dim ImportClass As String

        Dim oImportLib As System.Reflection.Assembly

        Dim importTypes() As Type

        Dim importType As Type
        Dim importFullName As Type

        Dim oimportinterface As Object
        Dim gndimportdesc As String
        Dim gndimport As String
        Dim monvalue As New Object

        Dim listgndimports As New Microsoft.VisualBasic.Collection

        Try
            Dim dll() As String
            dll = System.IO.Directory.GetFiles(My.Application.Info.DirectoryPath, "import_*.dll")

            If dll.Length > 0 Then

                Dim frmList As New frmGndList
                For Each nom As String In dll
                    sFN = nom
                    ' Each DLL is loaded and instantiated once just to read its description. The
                    ' first type whose full name contains GroundImport is used, and its Desc
                    ' method is called with no arguments.
                    oImportLib = System.Reflection.Assembly.LoadFile(sFN)

                    importTypes = oImportLib.GetTypes()
                    For Each importType In importTypes
                        If InStr(importType.FullName, "GroundImport") > 0 Then
                            ImportClass = importType.FullName
                            Exit For
                        End If
                    Next

                    importFullName = oImportLib.GetType(ImportClass)

                    oimportinterface = Activator.CreateInstance(importFullName)

                    gndimportdesc = DirectCast(importFullName.GetMethod("Desc").Invoke(oimportinterface, Nothing), String)

                    frmList.ListBox1.Items.Add(gndimportdesc)
                    ' The description is the key that maps to the file path, so two plug-ins with
                    ' the same description make Add throw; the import then reports an error and
                    ' returns False.
                    listgndimports.Add(nom, gndimportdesc)


                Next
                frmList.ListBox1.Sorted = True
                frmList.ShowDialog()
                Dim sSelectedGnd As String = frmList.Selectedgnd
                frmList.Dispose()
                ' If nothing was selected, the function returns False without importing.
                If Not IsNothing(sSelectedGnd) Then

                    gndimport = listgndimports(sSelectedGnd)
                    Dim params As New Microsoft.VisualBasic.Collection

                    sFN = gndimport
                    oImportLib = System.Reflection.Assembly.LoadFile(sFN)

                    importTypes = oImportLib.GetTypes()


                    For Each importType In importTypes
                        If InStr(importType.FullName, "GroundImport") > 0 Then
                            ImportClass = importType.FullName
                            Exit For
                        End If
                    Next

                    importFullName = oImportLib.GetType(ImportClass)

                    oimportinterface = Activator.CreateInstance(importFullName)


                    Select Case sSelectedGnd
                        ' This plug-in is created through a direct reference and receives the
                        ' conductor and construction databases plus two clearance options, which
                        ' default to 5.5 and 7. Any other plug-in's GndImp is invoked with no
                        ' arguments.
                        Case "Import easting/northing/elevation, Poles with constructions"

                            Dim fAdjustFirstClear As Single = PnWModel.clspnwmodel.GetPnWOpt("profiler", "clear1", 5.5)
                            Dim fAdjustSecondClear As Single = PnWModel.clspnwmodel.GetPnWOpt("profiler", "clear2", 7)

                            Dim argscclImp(3) As Object
                            argscclImp(0) = Structures.modDBs.CondDB
                            argscclImp(1) = Structures.modDBs.ConstrDB

                            argscclImp(2) = fAdjustFirstClear

                            argscclImp(3) = fAdjustSecondClear

                            Dim GndImp As New import_SOLNOTRA_excel_constr.GroundImport

                            params = DirectCast(GndImp.GndImp(argscclImp), Collection)

                        Case Else

                            params = importFullName.GetMethod("GndImp").Invoke(oimportinterface, Nothing)

                    End Select

                    If Not IsNothing(params) Then
                        Dim ndr As DataRow
                        Dim dtfrom As DataTable
                        ' Returned tables map by position to ground, poles, segments, attachment
                        ' points, segment temperatures and constructions, and params is indexed
                        ' from 1. A target table is cleared and refilled only when its incoming
                        ' table has rows. Rows are copied by ItemArray, so column order must match
                        ' the target.
                        Dim dtsto(5) As DataTable
                        dtsto = {dt_ground, dt_profpoles, dt_segments, dt_seg_attpt, Dt_seg_temps, dt_constr}

                        For ds As Int16 = 0 To params.Count - 1
                            dtfrom = DirectCast(params(ds + 1), DataTable)
                            If dtfrom.Rows.Count > 0 Then
                                dtsto(ds).Rows.Clear()
                                For Each dr As DataRow In dtfrom.Rows
                                    ndr = dtsto(ds).NewRow
                                    ndr.ItemArray = dr.ItemArray
                                    dtsto(ds).Rows.Add(ndr)
                                Next
                            End If
                        Next

                        ' Padding runs after the copy so that imported sections with fewer than
                        ' four temperature rows get defaults.
                        LoadMoreTemperatureConditions()

                    Else
                        Return False
                    End If

                Else
                    Return False
                End If

            Else
                MsgBox("There are no import options available", MsgBoxStyle.Information, "Profile")
                Return False
            End If

            Return True
        Catch ex As Exception
            MsgBox("Error in import" + vbNewLine + ex.Message, MsgBoxStyle.Information, "Profile")
            Return False
        End Try


    End Function

    ''' <summary>
    ''' For each segment, adds default conditions 1, 2 and so on until its section has four
    ''' temperature rows, without checking for duplicates. For example, a section with one row gets
    ''' defaults 1 to 3, each with include False.
    ''' </summary>
    Private Sub LoadMoreTemperatureConditions()
        Try
            Dim drcchtstr() As DataRow
            For Each dr As DataRow In dt_segments.Rows
                Dim ss As String = dr("strainsect")
                drcchtstr = Dt_seg_temps.Select("strsection='" & ss.Replace("'", "''") & "'")
                If drcchtstr.Count < 4 Then
                    For i As Int16 = 1 To 4 - drcchtstr.Count
                        Dim drTS As DataRow = Dt_seg_temps.NewRow
                        drTS("temp") = CSng(PnWModel.clspnwmodel.GetPnWOpt("profilerccttemp", "temp" & i.ToString, "0"))
                        drTS("include") = False
                        drTS("colour") = CInt(PnWModel.clspnwmodel.GetPnWOpt("profilerccttemp", "colour" & i.ToString, "0"))
                        drTS("label") = PnWModel.clspnwmodel.GetPnWOpt("profilerccttemp", "condition" & i.ToString, "")
                        drTS("strsection") = ss
                        Dt_seg_temps.Rows.Add(drTS)

                    Next

                End If

            Next
        Catch ex As Exception
            MsgBox(ex.Message(), MsgBoxStyle.Information, Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub

End Module
