' Draws a 200-by-200 polar plan view of a pole's tip loads onto a WPF Canvas through clsDrawing,
' with 0 at the top and angles running clockwise. DrawResultsPolarDiagram is the only public
' entry: it stores its arguments in fields, redraws the frame, then draws the pole outline,
' included circuit angles, per-result load and worst wind directions, stays and plant, in that
' order. Every direction is drawn by DrawLineInDirection as a line out from the centre (100,100).
' The constructor must run before drawing, because it creates the module-level lstLines that each
' refresh clears.
Imports System.Windows.Controls
Imports System.Windows.Media
Imports PnWModel
Imports System.Windows

Public Class clsTipPolarDiagram

	''' <summary>
	''' Set from the caller on each draw; each flag decides whether DrawPolar_stays draws its stay.
	''' </summary>
	Private bDrawStay1 As Boolean
	Private bDrawStay2 As Boolean

	Private _PolarD As clsDrawing

	''' <summary>
	''' Read late-bound: each value is used as a Dictionary(Of String, Object) of one result's keys.
	''' </summary>
	Private AllResults As Dictionary(Of String, Object)
	Private dtTiploads As DataTable
	Private TiploadPoleObject As Object
	Private Plant1 As Object
	Private Plant2 As Object
	Private cPolarDiag As Canvas
	''' <summary>
	''' Indexed by the position of a result in AllResults, so only seven results can be coloured; an
	''' eighth raises an exception that the Catch reports, and the remaining results are not drawn.
	''' </summary>
	Public Shared CircuitColours() As SolidColorBrush = {Brushes.DarkGreen, Brushes.Blue, Brushes.Orange, Brushes.LightGreen, Brushes.LightBlue, Brushes.Violet, Brushes.Gold}

	Public Sub DrawResultsPolarDiagram(_stay1 As Boolean, _stay2 As Boolean, PolarD As clsDrawing, _AllResults As Dictionary(Of String, Object), _dtTips As DataTable, _TipPoleObject As Object, _Plant1 As Object, _Plant2 As Object, _cPolarDiag As Canvas, _stayDir1 As Short, _stayDir2 As Short, Optional ByVal Blank As Boolean = False)
		Try

			bDrawStay1 = _stay1
			bDrawStay2 = _stay2


			' The PolarD argument is kept only briefly, because DrawPolar_refresh replaces _PolarD
			' with a new clsDrawing on _cPolarDiag.
			_PolarD = PolarD
			AllResults = _AllResults
			dtTiploads = _dtTips
			TiploadPoleObject = _TipPoleObject
			Plant1 = _Plant1
			Plant2 = _Plant2

			cPolarDiag = _cPolarDiag

			DrawPolar_refresh()

			' With Blank set, only the frame and the angle labels are drawn.
			If Blank = False Then
				DrawPolar_pole()
				DrawPolar_ccts()
				DrawPolar_tipresults_winddirs()
				DrawPolar_stays(_stayDir1, _stayDir2)
				DrawPolar_Plant()
			End If


		Catch ex As Exception
			MsgBox(ex.Message, vbInformation, System.Reflection.MethodBase.GetCurrentMethod.Name)
		End Try
	End Sub

	Private Sub DrawPolar_stays(Dir1 As Short, Dir2 As Short)
		Try
			' Each stay uses its own direction argument, so both stays appear when both flags are
			' set.
			If bDrawStay1 Then DrawAstay(Dir1)
			If bDrawStay2 Then DrawAstay(Dir2)
		Catch ex As Exception
			MsgBox(ex.Message, vbInformation, System.Reflection.MethodBase.GetCurrentMethod.Name)
		End Try
	End Sub

	Private Sub DrawAstay(Dirn As Short)
		Try
			' A 40-long IndianRed line, shorter than the 50-long result lines, with an ellipse
			' drawn at its far end.
			Dim P As Point = DrawLineInDirection(Dirn, Brushes.IndianRed, 40)
			_PolarD.DrawEllipse(P.X, P.Y, 5, 5, Brushes.IndianRed, False)
		Catch ex As Exception
			MsgBox(ex.Message, vbInformation, System.Reflection.MethodBase.GetCurrentMethod.Name)
		End Try
	End Sub

	Public Sub New(_Canvas As Canvas)
		' The diagram's canvas: DisplayTip follows the mouse over it. lstLines is shared by every
		' instance, and each new instance replaces it.
		mCanvas = _Canvas
		AddHandler mCanvas.MouseMove, AddressOf DisplayTip
		lstLines = New List(Of ALine)
	End Sub

	Private Function DisplayTip()
		Try

		Catch ex As Exception
			MsgBox(ex.Message, vbInformation, System.Reflection.MethodBase.GetCurrentMethod.Name)
		End Try
	End Function

	Private Sub DrawPolar_tipresults_winddirs()
		Try
			Dim dict As New Dictionary(Of String, Object)
			Dim index As Short = 0
			If IsNothing(AllResults) = False Then

				For Each kvp As KeyValuePair(Of String, Object) In AllResults

					' Late-bound assignment; a value that is not this dictionary type throws and
					' ends the loop at the Catch.
					dict = kvp.Value
					Dim Colour As SolidColorBrush = CircuitColours(index)
					index += 1
					For Each kvps As KeyValuePair(Of String, Object) In dict

						Select Case kvps.Key
							Case "direction"
								DrawLineInDirection(kvps.Value, Colour, 50)
							Case "worst dir"
								' The dashed worst-direction line needs an "iswindload" entry in
								' the same dictionary; if the key is missing, the lookup throws.
								If dict("iswindload") Then DrawLineInDirection(kvps.Value, Colour, 40, True)
						End Select

					Next
				Next

			End If
		Catch ex As Exception
			MsgBox(ex.Message, vbInformation, System.Reflection.MethodBase.GetCurrentMethod.Name)
		End Try
	End Sub


	Private Sub DrawPolar_ccts()
		Try
			If IsNothing(dtTiploads) = False Then
				If dtTiploads.Columns.Contains("include") Then
					' The filter expression "include" keeps only rows whose include column is
					' true.
					Dim aRows() As DataRow = dtTiploads.Select("include")
					For Each drow As DataRow In aRows
						' Circuits are the longest and thickest lines (70 long, thickness 2), so
						' they reach past the result lines.
						DrawLineInDirection(drow("angle"), Brushes.Black, 70, False, 2)
					Next
				End If
			End If

		Catch ex As Exception
			MsgBox(ex.Message, vbInformation, System.Reflection.MethodBase.GetCurrentMethod.Name)
		End Try
	End Sub

	Private Function DrawLineInDirection(Dirn As Short, Colour As SolidColorBrush, aLen As Single, Optional Dashed As Boolean = False, Optional Thickness As Short = 1) As Point
		Try

			Dim x, y As Single
			Dim pTmp As Point

			' Turns a compass bearing into a screen angle measured from the +x axis with y
			' pointing down. For example, Dirn 0 gives d = -90, so the end point is (100, 100 -
			' aLen) at the top, and Dirn 90 with aLen 50 gives (150, 100).
			Dim d As Short = Dirn - 90

			x = Math.Cos(d / 180 * Math.PI)
			y = Math.Sin(d / 180 * Math.PI)

			pTmp.X = 100 + aLen * x
			pTmp.Y = 100 + aLen * y

			Dim dashes As DoubleCollection
			If Dashed Then
				dashes = New DoubleCollection(New Double() {4, 2})
			Else
				dashes = Nothing
			End If
			_PolarD.DrawLine(100, 100, pTmp.X, pTmp.Y, Colour, Thickness, dashes)

			' If anything above throws, the function returns the default Point (0,0) instead.
			Return pTmp
		Catch ex As Exception
			MsgBox(ex.Message, vbInformation, System.Reflection.MethodBase.GetCurrentMethod.Name)
		End Try
	End Function

	Private Sub DrawPolar_pole()
		Try
			' Late-bound property; a round pole is drawn as an ellipse at the centre.
			If TiploadPoleObject.Round Then
				_PolarD.DrawEllipse(100, 100, 8, 8, Brushes.DarkGreen, True)
			Else
				DrawRectangularPole()
			End If

		Catch ex As Exception
			MsgBox(ex.Message, vbInformation, System.Reflection.MethodBase.GetCurrentMethod.Name)
		End Try
	End Sub

	Private Sub DrawRectangularPole()
		Try

			Dim pList(3) As Point

			Dim x, y As Single
			Dim mid As Single = 200

			' Scales the longer of Face and Side to 1. For example, Face 300 and Side 150 give x =
			' 1 and y = 0.5, which after multiplying by 6 are half-extents of 6 and 3.
			If TiploadPoleObject.Face >= TiploadPoleObject.Side Then
				y = TiploadPoleObject.Side / TiploadPoleObject.Face
				x = 1
			Else
				y = 1
				x = TiploadPoleObject.Face / TiploadPoleObject.Side
			End If
			x *= 6
			y *= 6
			' The corners are the rotated (±x, ±y) offsets from the centre, in loop order. At
			' Orientation 0 they are (94,103), (94,97), (106,97) and (106,103).
			pList(0).X = (mid / 2) + (-x * Cos(TiploadPoleObject.Orientation) - y * Sin(TiploadPoleObject.Orientation))
			pList(0).Y = (mid / 2) + (-x * Sin(TiploadPoleObject.Orientation) + y * Cos(TiploadPoleObject.Orientation))
			pList(1).X = (mid / 2) + (-x * Cos(TiploadPoleObject.Orientation) + y * Sin(TiploadPoleObject.Orientation))
			pList(1).Y = (mid / 2) + (-x * Sin(TiploadPoleObject.Orientation) - y * Cos(TiploadPoleObject.Orientation))
			' Rotate About the `X Centre
			pList(3).X = (mid / 2) + (x * Cos(TiploadPoleObject.Orientation) - y * Sin(TiploadPoleObject.Orientation))
			pList(3).Y = (mid / 2) + (x * Sin(TiploadPoleObject.Orientation) + y * Cos(TiploadPoleObject.Orientation))
			pList(2).X = (mid / 2) + (x * Cos(TiploadPoleObject.Orientation) + y * Sin(TiploadPoleObject.Orientation))
			pList(2).Y = (mid / 2) + (x * Sin(TiploadPoleObject.Orientation) - y * Cos(TiploadPoleObject.Orientation))

			' Draws three sides between consecutive corners; the line after the loop closes the
			' outline from corner 3 back to corner 0.
			For index As Short = 0 To 2
				_PolarD.DrawLine(pList(index).X, pList(index).Y, pList(index + 1).X, pList(index + 1).Y, Brushes.DarkGreen, 3, Nothing)
			Next
			_PolarD.DrawLine(pList(3).X, pList(3).Y, pList(0).X, pList(0).Y, Brushes.DarkGreen, 3, Nothing)


		Catch ex As Exception
			MsgBox(ex.Message, vbInformation, System.Reflection.MethodBase.GetCurrentMethod.Name)
		End Try
	End Sub

	Private Sub DrawPolar_Plant()
		Try
			If IsNothing(Plant1) = False Then
				If Plant1.Include Then
					DrawPlantRect(Plant1.Direction)
				End If
			End If
			If IsNothing(Plant2) = False Then
				If Plant2.Include Then
					DrawPlantRect(Plant2.Direction)
				End If
			End If

		Catch ex As Exception
			MsgBox(ex.Message, vbInformation, System.Reflection.MethodBase.GetCurrentMethod.Name)
		End Try
	End Sub

	'Face 3.16, Side 4.22, diag 4.84r = (4.22/3.16)cos θ + (3.16/4.22)sin θ

	Private Sub DrawPlantRect(DirectionOfFace As Single)
		' The plant box has fixed proportions of 1.5 by 1, normalised to width 5 and height of
		' about 3.33. Its near edge spans ±width across the face direction, and its far edge lies
		' 2*height further along that direction.
		Dim width, height As Single
		Dim mid As Short = 200
		Dim pList(3) As Point
		Dim DirnOfFace As Single
		Try
			DirnOfFace = DirectionOfFace
			width = 1.5
			height = 1
			If width >= height Then
				height = height / width
				width = 1
			Else
				width = width / height
				height = 1
			End If
			width *= 5
			height *= 5

			' Shifts the direction by 90 so that bearing 0 points up the screen, as in
			' DrawLineInDirection.
			DirnOfFace -= 90
			pList(0).Y = mid / 2 + Sin(DirnOfFace) - 1 * width * Sin(DirnOfFace + 90)
			pList(0).X = mid / 2 + Cos(DirnOfFace) - 1 * width * Cos(DirnOfFace + 90)
			pList(1).Y = mid / 2 + Sin(DirnOfFace) + 1 * width * Sin(DirnOfFace + 90)
			pList(1).X = mid / 2 + Cos(DirnOfFace) + 1 * width * Cos(DirnOfFace + 90)
			' Rotate About the `X Centre
			pList(3).Y = mid / 2 + Sin(DirnOfFace) + 2 * height * Sin(DirnOfFace) - 1 * width * Cos(DirnOfFace)
			pList(3).X = mid / 2 + Cos(DirnOfFace) + 2 * height * Cos(DirnOfFace) + 1 * width * Sin(DirnOfFace)
			pList(2).Y = mid / 2 + Sin(DirnOfFace) + 2 * height * Sin(DirnOfFace) + 1 * width * Cos(DirnOfFace)
			pList(2).X = mid / 2 + Cos(DirnOfFace) + 2 * height * Cos(DirnOfFace) - 1 * width * Sin(DirnOfFace)

			For index As Short = 0 To 2
				_PolarD.DrawLine(pList(index).X, pList(index).Y, pList(index + 1).X, pList(index + 1).Y, Brushes.DarkBlue, 1, Nothing)
			Next
			_PolarD.DrawLine(pList(3).X, pList(3).Y, pList(0).X, pList(0).Y, Brushes.DarkBlue, 1, Nothing)

		Catch ex As Exception
			MsgBox(ex.Message, vbInformation, System.Reflection.MethodBase.GetCurrentMethod.Name)
		End Try

	End Sub

	Private Sub DrawPolar_refresh()
		Try

			' Each refresh builds a new clsDrawing on cPolarDiag and draws the 25-to-175 border
			' with the four compass labels around the centre.
			_PolarD = New clsDrawing(cPolarDiag)
			_PolarD.DrawRectangle(25, 25, 175, 175, Brushes.DeepSkyBlue, 1)
			_PolarD.DrawText("0", 100, 15, 12, 2)
			_PolarD.DrawText("90", 180, 100, 12, 1)
			_PolarD.DrawText("180", 100, 185, 12, 2)
			_PolarD.DrawText("270", 20, 100, 12, 3)
			' Clears the list shared across instances, so it fails if no instance has yet been
			' constructed.
			lstLines.Clear()

		Catch ex As Exception
			MsgBox(ex.Message, vbInformation, System.Reflection.MethodBase.GetCurrentMethod.Name)
		End Try
	End Sub
	''' <summary>
	''' These wrappers pass straight to PnWModel.TrigFunctions, taking the argument in the unit that
	''' CosD and SinD expect.
	''' </summary>
	Private Function Cos(what As Single) As Single
		Return PnWModel.TrigFunctions.CosD(what)
	End Function

	Private Function Sin(what As Single) As Single
		Return PnWModel.TrigFunctions.SinD(what)
	End Function


End Class
