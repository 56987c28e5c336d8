' Imports ground profile points and pole positions from an ASCII DXF file into DataTables for the
' profiler. GndImp opens the frmMain dialog and checks the header version. It then makes two
' passes over the ENTITIES section. The first pass turns LINE, VERTEX and LWPOLYLINE entities on
' the ground layer into chainage/level rows, shifting each point by the first ground point. The
' second pass reuses that offset to turn vertical LINEs on the pole layer into pole rows, named
' from TEXT entities read earlier in the same pass. GetNextEnt fills the shared sEnt buffer with
' one entity's group code/value pairs and leaves the next entity's name in sValue, so the loops
' handle each entity one call behind its type.
Imports System.IO
Imports PnWModel.Interfaces
Imports PnWModel
Imports System.Runtime.InteropServices

''' <summary>
''' Implements the GroundImport interface through GndImp and Desc; the fields below hold the parsing
''' state for one import.
''' </summary>
Public Class GroundImport
    Implements PnWModel.Interfaces.GroundImport

    Public dbName As String
    Public sIni As String
    ''' <summary>
    ''' After GetNextEnt, holds the value paired with the code 0 that ended the read, which is the
    ''' type name of the following entity, or Nothing at end of file.
    ''' </summary>
    Dim sValue As String
    Dim sCode As String
    Dim sEntType As String
    ''' <summary>
    ''' Buffer for one entity: row 1 holds group codes and row 2 trimmed values, from index 1 up to
    ''' iCnt. Index 0 is not used, and an entity with more than 50000 pairs cannot fit.
    ''' </summary>
    Dim sEnt(2, 50000) As String
    ''' <summary>
    ''' Number of pairs currently in sEnt, as returned by GetNextEnt.
    ''' </summary>
    Dim iCnt As Integer
    Dim ffrr As Integer
    ''' <summary>
    ''' Running count of lines read, shown in the error message of GndImp.
    ''' </summary>
    Dim lnCnt As Integer
    ''' <summary>
    ''' Selects how PutGndPointInDatatable reads coordinates: 0 distance/slope, 1 distance/chainage,
    ''' 2 chainage/level.
    ''' </summary>
    Public gl As Integer
    Private Structure PolesID
        Public ID As String
        Public X As Single
    End Structure
    ''' <summary>
    ''' Pole labels from TEXT entities on the pole layer, filled from index 1 during the second
    ''' pass.
    ''' </summary>
    Private Poles() As PolesID
    ''' <summary>
    ''' Previous point, used by the distance modes 0 and 1 of PutGndPointInDatatable.
    ''' </summary>
    Dim lastX, lastY As Single
    ''' <summary>
    ''' Counter behind the generated "Auto" pole IDs.
    ''' </summary>
    Dim poleID As Integer
    Dim objReader As StreamReader
    Public sLength As Integer

    ''' <summary>
    ''' Returns a Collection of dt_ground, dt_pole and dt_segs in that order. It returns Nothing
    ''' when the version check fails, when no ENTITIES line is found, or when any step inside the
    ''' Try throws.
    ''' </summary>
    Public Function GndImp() As Collection Implements PnWModel.Interfaces.GroundImport.GndImp
    Dim bAddOffset As Boolean
        Dim x1, y1, z1, x2, y2, z2 As Single  ' used in line, vertex, lwpolyline etc
    Dim sTm As DataSet = New DataSet
    Dim offX, offY As Single
    Dim format As String
    Dim frmDXF As frmMain = New frmMain
    Dim sLine As String
    Dim iC3 As Integer
    Dim bBreakLoop As Boolean
        Dim relXY, clr1, clr2 As String  ' db user defined sections
        Dim iCnt2 As Integer
        Dim sCode2, sValue2 As String
        Dim sConvFactor As String
        Dim dfX, dfY As Single
        Dim qt As String
        Dim LayerToProcess, PoleLayer As String
        Dim unit As Integer
        Dim insunit As String
        Dim sText As String

        Try
            ' CreateDB replaces the module tables, so rows from a previous import do not carry
            ' over.
            CreateDB()
            Dim ft As Integer

            Clear1 = PnWModel.clspnwmodel.GetPnWOpt("profiler", "clear1")
            Clear2 = PnWModel.clspnwmodel.GetPnWOpt("profiler", "clear2")
            ' Chainage/level mode: each ground point becomes one row, with no filtering on
            ' direction.
            gl = 2

            lastX = 0
            lastY = 0
            ' The reads below use sFile, the layer names and RelX/RelY from Module2, so these must
            ' be set by the time the dialog returns.
            frmDXF.ShowDialog()

            qt = """"
            Dim pp As Integer
            pp = 500
            ' Poles holds indices 0 to 500 and labels start at 1, so a 501st label throws an
            ' exception that the outer Catch reports.
            ReDim Poles(pp)
            Dim pp2 As Integer
            pp2 = 0

            lastX = 0
            lastY = 0
            poleID = 0
            Dim bAddedToPoleOffset As Boolean
            bAddedToPoleOffset = False
            lnCnt = 0

            objReader = New StreamReader(sFile)

            'see if valid file
            Do While Not objReader.EndOfStream
                sLine = objReader.ReadLine
                lnCnt = lnCnt + 1
                If sLine = "$ACADVER" Then
                    ' The line after $ACADVER is its group code and the next one is the version
                    ' string.
                    sLine = objReader.ReadLine
                    lnCnt = lnCnt + 1
                    sLine = objReader.ReadLine
                    lnCnt = lnCnt + 1
                    format = sLine

                    Select Case format
                        ' Only these version strings are accepted; any other ends the import with
                        ' Nothing.
                        Case "AC1009", "AC1010", "AC1018", "AC1021", "AC1024", "AC1015"

                        Case Else
                            MsgBox("Not a valid DXF version. Please convert to ACAD 2007 DXF or earlier.", MsgBoxStyle.Exclamation, "Import DXF")
                            objReader.Close()
                            Return Nothing
                    End Select
                End If
                If sLine = "ENTITIES" Then
                    Exit Do
                End If
            Loop

            ' Reached when the file ends without an ENTITIES line.
            If Not sLine = "ENTITIES" Then
                MsgBox("Not a valid DXF file", MsgBoxStyle.Exclamation, "Import DXF")
                objReader.Close()
                Exit Function
            End If

            ' Right after ENTITIES the first pair is code 0 with the first entity's name, so this
            ' call stores no pairs (iCnt = 0) and only sets sValue.
            iCnt = GetNextEnt()    ' get first entity

            ' Each pass handles the entity whose pairs are in sEnt and whose name was moved into
            ' sEntType at the end of the previous pass. The first iteration sees iCnt = 0 and
            ' matches no layer.
            Do
                'ends with the word "ENDSEC"

                If EntityIsOnGroundLayer() Then
                    Select Case sEntType
                        Case "LINE"
                            For iC3 = 1 To iCnt
                                ' Group codes are parsed as numbers, so padded codes such as "
                                ' 10" still match. A code that an entity lacks leaves the
                                ' coordinate from an earlier entity.
                                Select Case csng2(sEnt(1, iC3))
                                    Case 10      'x1
                                        x1 = csng2(sEnt(2, iC3))
                                    Case 20   'y1
                                        y1 = csng2(sEnt(2, iC3))
                                    Case 30  'z1
                                        z1 = csng2(sEnt(2, iC3))
                                    Case 11   'x2
                                        x2 = csng2(sEnt(2, iC3))
                                    Case 21  'y2
                                        y2 = csng2(sEnt(2, iC3))
                                    Case 31  'z2
                                        z2 = csng2(sEnt(2, iC3))
                                End Select
                            Next iC3

                            ' The first ground entity's start point becomes the origin. For
                            ' example, a first line from (1000, 50) to (1012, 53) gives the points
                            ' (0, 0) and (12, 3).
                            If bAddedToPoleOffset = False Then
                                offX = x1
                                offY = y1
                                dfX = -1
                                dfY = 0
                            End If
                            x1 = x1 - offX
                            y1 = y1 - offY
                            x2 = x2 - offX
                            y2 = y2 - offY

                            ' Chainage and easting both take x, and z goes in as northing. Both
                            ' ends are stored, so joined lines add their shared point twice.
                            PutGndPointInDatatable(x1, y1, x1, z1)
                            PutGndPointInDatatable(x2, y2, x2, z2)
                            bAddedToPoleOffset = True

                            dfX = x2
                            dfY = y2
                        Case "VERTEX"
                            For iC3 = 1 To iCnt
                                Select Case csng2(sEnt(1, iC3))
                                    Case 10      'x1
                                        x1 = csng2(sEnt(2, iC3))
                                    Case 20   'y1
                                        y1 = csng2(sEnt(2, iC3))
                                    Case 30  'z1
                                        z1 = csng2(sEnt(2, iC3))
                                End Select
                            Next iC3

                            ' Vertices of a POLYLINE on the ground layer arrive here one per
                            ' entity. The first point seen, from any entity type, fixes the
                            ' offset.
                            If bAddedToPoleOffset = False Then
                                offX = x1
                                x1 = 0
                                offY = y1
                                y1 = 0
                                bAddedToPoleOffset = True
                            Else
                                x1 = x1 - offX
                                y1 = y1 - offY
                            End If
                            PutGndPointInDatatable(x1, y1, x1, z1)

                        Case "POLYLINE"
                            ' The header point is a placeholder. The points follow as VERTEX entities.
                        Case "LWPOLYLINE"  'treat each co/ord as a vertex
                            ' Pairs (10,5),(20,7),(10,9),(20,8) give the points (0,0) and (4,1),
                            ' with the first pair setting the offset.
                            For iC3 = 1 To iCnt
                                Select Case csng2(sEnt(1, iC3))
                                    Case 10
                                        x1 = csng2(sEnt(2, iC3))
                                        ' Assumes the code 20 pair directly follows code 10; iC3
                                        ' is moved past it below. Only AC1009 also takes z from
                                        ' the slot after that, and other versions store z = 0.
                                        y1 = csng2(sEnt(2, iC3 + 1))
                                        If format = "AC1009" Then
                                            z1 = csng2(sEnt(2, iC3 + 2))
                                        Else
                                            z1 = 0
                                        End If

                                        'treat same as a vertex
                                        If bAddedToPoleOffset = False Then
                                            offX = x1
                                            x1 = 0
                                            offY = y1
                                            y1 = 0
                                            bAddedToPoleOffset = True
                                        Else
                                            x1 = x1 - offX
                                            y1 = y1 - offY
                                        End If
                                        PutGndPointInDatatable(x1, y1, x1, z1)

                                        iC3 = iC3 + 1
                                End Select
                            Next iC3

                        Case Else
                    End Select
                End If

                ' Promotes the name read by the last GetNextEnt; Nothing at end of file or ENDSEC
                ' stops the loop.
                sEntType = sValue

                If sEntType IsNot Nothing AndAlso Not sEntType = "ENDSEC" Then
                    iCnt = GetNextEnt()
                Else
                    Exit Do
                End If
            Loop

            '************* Poles at this stage **************************
            objReader.Close()
            ' The file is reopened from the start so pole entities use the offset fixed by the
            ' ground pass. If no ground entity was found, offX and offY are still 0.
            objReader = New StreamReader(sFile)

            'see if valid file
            Do While Not objReader.EndOfStream
                sLine = objReader.ReadLine
                lnCnt = lnCnt + 1
                If sLine = "ENTITIES" Then
                    Exit Do
                End If
            Loop

            If Not sLine = "ENTITIES" Then
                MsgBox("Not a valid DXF file", MsgBoxStyle.Exclamation, "Import DXF")
                FileClose()
                Exit Function
            End If

            iCnt = GetNextEnt()    ' get first entity

            Do
                'ends with the word "ENDSEC"

                If isPole() Then
                    Select Case sEntType
                        Case "LINE"
                            For iC3 = 1 To iCnt
                                Select Case csng2(sEnt(1, iC3))
                                    Case 10      'x1
                                        x1 = csng2(sEnt(2, iC3))
                                    Case 20   'y1
                                        y1 = csng2(sEnt(2, iC3))
                                    Case 11   'x2
                                        x2 = csng2(sEnt(2, iC3))
                                    Case 21  'y2
                                        y2 = csng2(sEnt(2, iC3))
                                End Select
                            Next iC3
                            x1 = x1 - offX
                            x2 = x2 - offX
                            y1 = y1 - offY
                            y2 = y2 - offY

                            ' Only vertical lines become poles, and the x comparison is exact. y1
                            ' and y2 are passed in file order, so the sign of the height follows
                            ' the drawing direction.
                            If x1 = x2 Then
                                PutInPole(x1, y1, y2)
                            End If
                        Case "TEXT"
                            ' Code 10 gives the insertion x and code 1 the label; only x is kept.
                            ' A TEXT without code 1 reuses the previous label.
                            For iC3 = 1 To iCnt
                                Select Case csng2(sEnt(1, iC3))
                                    Case 10      'x1
                                        x1 = csng2(sEnt(2, iC3))
                                    Case 1  'text
                                        sText = sEnt(2, iC3)
                                End Select
                            Next iC3
                            x1 = x1 - offX

                            pp2 = pp2 + 1
                            Poles(pp2).ID = sText
                            Poles(pp2).X = x1
                        Case Else
                    End Select
                End If

                sEntType = sValue
                If sEntType IsNot Nothing AndAlso Not sEntType = "ENDSEC" Then
                    iCnt = GetNextEnt()
                Else
                    Exit Do
                End If
            Loop
            objReader.Close()
            frmDXF.Close()
            ' A VB Collection is 1-based: item 1 is ground, 2 is poles and 3 is segments. dt_segs
            ' is the module's table as created, since CreateDB does not rebuild it.
            Dim c As Collection = New Collection
            c.Add(dt_ground)
            c.Add(dt_pole)
            c.Add(dt_segs)
            Return c
        Catch ex As Exception
            ' Reports the last coordinates parsed and the running line count.
            MsgBox("Error loading groundline/profilepole data" + vbCrLf + "Error " & Err().Number & vbCrLf & Err().Description & vbCrLf & "x/y=" & x1 & "/" & y1 & vbCrLf & "line number " & lnCnt, MsgBoxStyle.Critical, "gndDXF.exe")
            If objReader IsNot Nothing Then objReader.Close()
            frmDXF.Close()
            Exit Function
        End Try
    End Function

    ''' <summary>
    ''' Label for this import option, returned through the interface.
    ''' </summary>
    Public Function Desc() As String Implements PnWModel.Interfaces.GroundImport.Desc
        Return "Import chainage/level from DXF file"
    End Function

    ''' <summary>
    ''' Builds new ground and pole tables with their columns. An error is shown in a message box and
    ''' leaves whichever table had been assigned so far.
    ''' </summary>
    Private Sub CreateDB()
        Try
            Dim Col As DataColumn

            'Create dt_Ground datatable
            '----------------------
            Dim ColumnsGT() As DataColumn = New DataColumn() _
                {New DataColumn("Distance", GetType(System.Single)),
                New DataColumn("Slope", GetType(System.Single)),
                New DataColumn("Chainage", GetType(System.Single)),
                New DataColumn("Level", GetType(System.Single)),
                New DataColumn("Clearance1", GetType(System.Single)),
                New DataColumn("Clearance2", GetType(System.Single)),
                New DataColumn("Easting", GetType(System.Single)),
                New DataColumn("Northing", GetType(System.Single)),
                New DataColumn("Comment", GetType(System.String))}

            dt_ground = New DataTable

            For Each Col In ColumnsGT
                dt_ground.Columns.Add(Col)
            Next


            'pole table
            '-----------
            Dim ColumnsPT() As DataColumn = New DataColumn() _
            {New DataColumn("ID", GetType(System.String)),
            New DataColumn("Distance", GetType(System.Single)),
            New DataColumn("HeightAG", GetType(System.Single)),
            New DataColumn("Length", GetType(System.Single)),
            New DataColumn("Sunk", GetType(System.Single)),
            New DataColumn("Easting", GetType(System.Single)),
            New DataColumn("Northing", GetType(System.Single)),
            New DataColumn("structure", GetType(System.String)),
            New DataColumn("strOrient", GetType(System.Single)),
            New DataColumn("foundationCode", GetType(System.String)),
            New DataColumn("soilCode", GetType(System.String)),
            New DataColumn("glDiameter", GetType(System.Single)),
            New DataColumn("poleMountPlant", GetType(System.String)),
            New DataColumn("numConstructions", GetType(System.Int64)),
            New DataColumn("constrCode", GetType(System.String)),
            New DataColumn("attachHt", GetType(System.String)),
            New DataColumn("constrOrient", GetType(System.String)),
            New DataColumn("constrVoltage", GetType(System.String)),
            New DataColumn("remarks", GetType(System.String)),
            New DataColumn("plantAttachHt", GetType(System.Single)),
            New DataColumn("plantOrient", GetType(System.Single)),
            New DataColumn("colour", GetType(System.Int64)),
            New DataColumn("dwghdl", GetType(System.Int32)),
            New DataColumn("photo", GetType(System.String)),
            New DataColumn("stayed", GetType(System.Boolean)),
            New DataColumn("staydir", GetType(System.Single)),
            New DataColumn("stayht", GetType(System.Single)),
            New DataColumn("stayangle", GetType(System.Single)),
            New DataColumn("diam", GetType(System.Single))}

            dt_pole = New DataTable

            ' Stay columns default to 0 or False, because PutInPole sets only some columns. ID is
            ' unique, so a second pole with the same label fails in Rows.Add.
            For Each Col In ColumnsPT
                Select Case Col.ColumnName
                    Case "stayht", "stayangle", "staydir"
                        Col.DefaultValue = 0
                    Case "stayed"
                        Col.DefaultValue = False
                    Case "ID"
                        Col.Unique = True
                End Select
                dt_pole.Columns.Add(Col)
            Next

        Catch ex As Exception
            MsgBox(ex.Message, , "CreateDB")
        End Try
    End Sub

    'reads an entity from the file
    'an entity can take multiple lines from file
    Private Function GetNextEnt() As Integer   ' returns the number of elements in the entity
        Dim lCnt As Integer

        Try
            lCnt = 0
            ' Stores pairs from index 1 until a pair with code 0, whose value stays in sValue. Val
            ' gives 0 for a blank or non-numeric code line too. At end of file ReadLine returns
            ' Nothing, so the loop ends there with sValue Nothing. On an exception the message is
            ' shown and 0 is returned.
            Do
                sCode = objReader.ReadLine()
                lnCnt = lnCnt + 1
                sValue = objReader.ReadLine()
                lnCnt = lnCnt + 1
                If Val(sCode) = 0 Then
                    GetNextEnt = lCnt
                    Exit Function    'next entity inline
                Else
                    lCnt = lCnt + 1
                    sEnt(1, lCnt) = sCode
                    ' Values are trimmed but codes are not; callers parse the codes as numbers.
                    sEnt(2, lCnt) = Trim(sValue)
                End If
            Loop
        Catch ex As Exception
            MsgBox(lCnt & ";" & ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Function

    ''' <summary>
    ''' True when any pair has group code 8, the layer name, equal to sGndLayer after upper-casing
    ''' the value, so sGndLayer must be upper case to match. CShort throws on a non-numeric code;
    ''' the Catch shows it and the result stays False.
    ''' </summary>
    Private Function EntityIsOnGroundLayer() As Boolean
        'check if entity is on layer
        Dim iCnt2 As Integer
        Dim iCnt3 As Integer
        Dim bFound As Boolean

        Try
            iCnt3 = iCnt
            bFound = False
            For iCnt2 = 1 To iCnt3
                If CShort(sEnt(1, iCnt2)) = 8 And UCase(sEnt(2, iCnt2)) = sGndLayer Then
                    bFound = True
                    Exit For
                End If
            Next
            EntityIsOnGroundLayer = bFound
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Function

    ''' <summary>
    ''' Same layer test against sPoleLayer, but Val is used on the code, so a non-numeric code
    ''' counts as 0 instead of throwing.
    ''' </summary>
    Private Function isPole() As Boolean
        'check if entity is on layer
        Dim iCnt2 As Integer
        Dim iCnt3 As Integer
        Dim bFound As Boolean

        Try
            iCnt3 = iCnt
            bFound = False
            For iCnt2 = 1 To iCnt3
                If Val(sEnt(1, iCnt2)) = 8 And UCase(sEnt(2, iCnt2)) = sPoleLayer Then
                    bFound = True
                    Exit For
                End If

            Next
            isPole = bFound
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Function

    ''' <summary>
    ''' Turns one drawing point into a dt_ground row according to gl. The parameters are ByRef but
    ''' are not changed here.
    ''' </summary>
    Private Sub PutGndPointInDatatable(ByRef Ch As Single, ByRef Le As Single, ByRef Ea As Single, ByRef No As Single)
        Dim var, var2 As Single
        Dim temp As Single
        Try
            Select Case gl
                ' Points whose Ch is not greater than lastX are dropped, so this mode needs
                ' chainage that increases along the file.
                Case 0 		' coordinates refer to distance/slope codes
                    'calculate distance/slope codes and put data to table ground
                    If Ch - lastX > 0 Then  'don't put in any zero chainage records
                        ' calculate horizontal distance in centimetres and convert to same scale
                        '
                        If Ch > 0 Then
                            ' With RelX = RelY = 1, a last point of (0, 0) and a new point of (3,
                            ' 4), the distance is 5 and the slope is atan(4/3) = 53.13 degrees.
                            var = (((Ch - lastX) / RelX) ^ 2 + ((Le - lastY) / RelY) ^ 2) ^ 0.5
                        Else
                            var = 0
                        End If
                        'slope in degrees
                        If Ch > 0 Then
                            temp = CType(System.Math.Atan(((Le - lastY) / RelY) / ((Ch - lastX) / RelX)), Single)
                            ' Dividing by pi/180 converts radians to degrees.
                            var2 = temp / 0.017453292519943295
                        Else
                            var2 = 0
                        End If
                        lastY = Le
                        lastX = Ch
                        ' put a record in dt_ground
                        EnterARecord(var, var2, 0, 0, Ea, No)
                    End If

                ' Distance here is the horizontal step only, not the length along the slope.
                Case 1		'co-ordinates refer to distance/chainage
                    If Ch - lastX > 0 Then  'don't put in any zero chainage records
                        ' calculate horizontal distance in centimetres and convert to same scale
                        var = (Ch - lastX) / RelX
                        'slope in degrees
                        If Ch > 0 Then
                            var2 = System.Math.Atan(((Le - lastY) / RelY) / ((Ch - lastX) / RelX)) / 0.017453292519943295
                        Else
                            lastY = 0
                            var2 = lastY
                        End If
                        lastY = Le
                        lastX = Ch
                        EnterARecord(var, var2, 0, 0, Ea, No)         ' put a record in dt_ground
                    End If

                ' The mode used by GndImp: chainage and level are the scaled x and y, and repeated
                ' or backward points are kept.
                Case 2		' coordinates refer to chainage/level codes
                    ' relative to top of chainage/level profile table
                    EnterARecord(0, 0, Ch / RelX, Le / RelY, Ea, No)
            End Select
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub

    ''' <summary>
    ''' Appends one ground row rounded to 3 decimals. Easting and northing are divided by RelX and
    ''' RelY here, while chainage and level arrive already scaled. Lower-case names still find the
    ''' columns because DataTable falls back to a case-insensitive name match.
    ''' </summary>
    Private Sub EnterARecord(ByVal Dist As Single, ByVal Slope As Single, ByVal Ch As Single, ByVal Lev As Single, ByVal Ea As Single, ByVal No As Single)
        Try
            Dim r As DataRow

            r = dt_ground.NewRow()
            r("Distance") = Math.Round(Dist, 3)
            r("Slope") = Math.Round(Slope, 3)
            r("chainage") = Math.Round(Ch, 3)
            r("level") = Math.Round(Lev, 3)
            r("easting") = Math.Round(Ea / RelX, 3)
            r("northing") = Math.Round(No / RelY, 3)
            r("clearance1") = Clear1
            r("clearance2") = Clear2
            dt_ground.Rows.Add(r)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub

    ''' <summary>
    ''' Adds one pole row at x1 with height y2 - y1 scaled by RelY. For example, a line from (240,
    ''' 10) to (240, 22) with RelX = RelY = 1 gives Distance 240 and HeightAG and Length 12. The
    ''' Auto counter rises for every pole, labelled or not, so Auto numbers can skip.
    ''' </summary>
    Private Sub PutInPole(ByRef x1 As Single, ByRef y1 As Single, ByRef y2 As Single)
        Dim newID As String
        Dim i As Integer
        Dim r As DataRow
        Dim xx As String

        Try
            poleID = poleID + 1
            newID = "Auto" & poleID.ToString

            ' A label is found only if its TEXT entity came before this line in the file, since
            ' Poles is filled during this same pass. The match needs exact Single equality between
            ' the text insertion x and the line x after the offset. Labels start at Poles(1).
            For Each p In Poles.Skip(1)
                If p.ID IsNot Nothing AndAlso p.X = x1 Then
                    newID = p.ID
                    Exit For
                End If
            Next

            r = dt_pole.NewRow()
            r("ID") = newID
            ' Distance and Easting are rounded to 1 decimal, heights to 3.
            r("Distance") = Math.Round(x1 / RelX, 1)
            r("HeightAG") = Math.Round((y2 - y1) / RelY, 3)
            r("Length") = Math.Round((y2 - y1) / RelY, 3)
            r("Sunk") = 0
            r("Easting") = Math.Round(x1 / RelX, 1)
            r("Northing") = 0

            ' A duplicate ID breaks the unique constraint and throws; the Catch shows the message
            ' and no row is added.
            dt_pole.Rows.Add(r)

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub

    ''' <summary>
    ''' Parses with the invariant culture, so the decimal separator is always "." whatever the
    ''' locale. Non-numeric text throws, which the outer Catch in GndImp reports.
    ''' </summary>
    Function csng2(ByVal vVar As Object) As Single
        'handles blank entry case cos csng crashes on blank
        If vVar = "" Then
            Return 0
        Else
            Return Single.Parse(CStr(vVar), Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture)
        End If
    End Function


End Class

''' <summary>
''' Shared state for the import: settings read by GndImp and its helpers, and the three result
''' tables returned to the caller.
''' </summary>
Module Module2
    Public Clear1 As Single
    Public Clear2 As Single
    ''' <summary>
    ''' Divisors that scale drawing units to output units for x and y.
    ''' </summary>
    Public RelX As Single
    Public RelY As Single
    ''' <summary>
    ''' Layer names, compared with upper-cased layer values from the file.
    ''' </summary>
    Public sGndLayer As String
    Public sPoleLayer As String
    Public sFile As String
    Public dt_ground As DataTable = New DataTable
    Public dt_pole As DataTable = New DataTable
    Public dt_segs As DataTable = New DataTable
End Module
