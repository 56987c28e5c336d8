' Runs a standalone sag-tension check for one conductor span. Load fills a conductor-code
' autocomplete list from the collection passed in and seeds every box with defaults from
' api.GetPnWOpt. Three equivalent tension entries (%CBL, tension, table value) are kept in step by
' TextChanged handlers that unhook each other while they write. The Calculate button hands the
' inputs to a clsSagTenCalc instance and writes its results into the two-column grid, colouring
' %CBL rows red above a configured limit. thisCond, set when the code box matches a conductor,
' supplies the CBL and Bundled flag for all these conversions.
Imports System.Reflection
Imports System.Windows.Forms.Integration
Imports BririRex
Imports Structures

Public Class frmSagTenAlone
    ''' <summary>
    ''' Autocomplete source for txtCode, filled once in Load with conductor codes.
    ''' </summary>
    Private CondSource As New AutoCompleteStringCollection()
    ''' <summary>
    ''' Keyed by conductor code with name1 as the value, so a repeated code in the source collection
    ''' makes Collection.Add throw inside Load.
    ''' </summary>
    Private CondNames As New Collection
    ''' <summary>
    ''' Conductor whose CBL, Bundled and Drag drive the %CBL conversions and warnings; it keeps its
    ''' last value when the code box stops matching.
    ''' </summary>
    Private thisCond As modStructures.CondParameters
    Private api As clsBririRex
    ''' <summary>
    ''' Seed for txtSag; Load copies it only when it is positive.
    ''' </summary>
    Private _CalcdSag As Single
    Private _CondsDB As Collection
    ''' <summary>
    ''' Applied as the form height near the end of Load.
    ''' </summary>
    Private _FormHt As Integer
    ''' <summary>
    ''' When False, Load removes the form's background image.
    ''' </summary>
    Private _TrialMode As Boolean
    ''' <summary>
    ''' Dialog reused by btnSagField on every click; it must expose a Res member, which is read
    ''' late-bound.
    ''' </summary>
    Private _SagCalcForm As Form
    ''' <summary>
    ''' Late-bound object whose clspnwmodel.OpenForms collection receives the MES dialog.
    ''' </summary>
    Private _PnwModel As Object
    ''' <summary>
    ''' Only the designer setup runs here: api, _CondsDB and the other fields stay unset, yet Load
    ''' and every calculation read them.
    ''' </summary>
    Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' Stores the references only; all list filling and default loading happens in Load.
    ''' </summary>
    Sub New(theapi As clsBririRex, CondsDB As Collection, FormHt As Integer, TrialMode As Boolean, CalcedSag As Single, SagCalcForm As Form, pnwmodel_ As Object)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        api = theapi
        _CondsDB = CondsDB
        _FormHt = FormHt
        _TrialMode = TrialMode
        _CalcdSag = CalcedSag
        _SagCalcForm = SagCalcForm
        _PnwModel = pnwmodel_
    End Sub

    ''' <summary>
    ''' The setter also writes txtSag, so setting it after construction updates the display as well
    ''' as the stored value.
    ''' </summary>
    Public Property CalcdSag As Single
        Set(value As Single)
            _CalcdSag = value
            txtSag.Text = value.ToString
        End Set
        Get
            Return _CalcdSag
        End Get
    End Property

    Private Sub frmSagTen_DoubleClick(sender As Object, e As EventArgs) Handles Me.DoubleClick
        MsgBox("Module version " + Assembly.GetExecutingAssembly().GetName().Version.ToString, MsgBoxStyle.Information, "Module version")
    End Sub

    Private Sub frmSagTen_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Exit Sub
    End Sub

    ''' <summary>
    ''' A key press that reaches the form clears the results grid.
    ''' </summary>
    Private Sub frmSagTen_KeyPress(sender As Object, e As KeyPressEventArgs) Handles MyBase.KeyPress
        dgv1.Rows.Clear()
    End Sub

    ''' <summary>
    ''' Builds the conductor list first, then the code box (which sets thisCond), then the tension
    ''' defaults that need thisCond's CBL, then the remaining inputs and grid.
    ''' </summary>
    Private Sub frmSagTen_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim IceNames As New List(Of String)
        Try
            Me.Icon = api.FormIcon
            ' An empty working-set option loads every conductor; otherwise only conductors whose
            ' setname matches are loaded.
            Dim defworkingset = CStr(api.GetPnWOpt("misc", "defworkingset", ""))
            If defworkingset = "" Then
                Dim n As Int16 = 0
                ' Items are late-bound Objects, so Code, name1 and setname are resolved at run
                ' time and a missing member throws into the catch below.
                For Each cond1 As Object In _CondsDB
                    CondSource.Add(cond1.Code)
                    CondNames.Add(cond1.name1, cond1.Code)
                    n += 1
                Next
                Debug.Print("{0} conductors loaded", n)
            Else
                Dim i As Int16 = 0
                For Each cond1 As Object In _CondsDB
                    ' Counting pass first, so a working set with no members falls back to the full
                    ' list instead of leaving autocomplete empty.
                    If cond1.setname = defworkingset Then i += 1
                Next

                If i > 0 Then
                    For Each cond1 As Object In _CondsDB
                        If cond1.setname = defworkingset Then
                            CondSource.Add(cond1.Code)
                            CondNames.Add(cond1.name1, cond1.Code)
                        End If
                    Next
                Else
                    For Each cond1 As Object In _CondsDB
                        CondSource.Add(cond1.Code)
                        CondNames.Add(cond1.name1, cond1.Code)
                    Next
                End If
            End If

            With txtCode
                .AutoCompleteCustomSource = CondSource
                .AutoCompleteMode = AutoCompleteMode.SuggestAppend
                .AutoCompleteSource = AutoCompleteSource.CustomSource
            End With

            lblName1.Text = ""

            ' Attached with AddHandler rather than Handles so the sync handlers can detach and
            ' reattach each other. They are attached before the defaults below are written, so
            ' writing one default fills the other two boxes.
            AddHandler txtPerCBL.TextChanged, AddressOf txtPerCBL_TextChanged
            AddHandler txtkN.TextChanged, AddressOf txtkN_TextChanged
            AddHandler txtTable.TextChanged, AddressOf txtTable_TextChanged
            txtCode.Text = api.GetPnWOpt("misc", "defcond")
            ' Called explicitly because assigning Text raises TextChanged only when the text
            ' changes, and thisCond must be set before the tension defaults are converted.
            txtCode_TextChanged(Nothing, Nothing)

            lblStdTemp.Text = clsBririRex.StandardTemperature
            Dim defTension = CStr(api.GetPnWOpt("sagten", "deftension"))
            Dim SelTenType = api.GetPnWOpt("sagten", "tensiontype")
            ' tensiontype picks which box receives deftension, and that box's handler derives the
            ' other two. For example, "%CBL" with 20 and a CBL of 100 gives 20 in txtkN. Any other
            ' value leaves all three boxes empty.
            Select Case SelTenType
                Case "%CBL"
                    txtPerCBL.Text = api.GetPnWOpt("sagten", "deftension")
                    txtPerCBL_TextChanged(Nothing, Nothing)
                Case "tension"
                    txtkN.Text = api.GetPnWOpt("sagten", "deftension")
                    txtkN_TextChanged(Nothing, Nothing)
                Case "table"
                    txtTable.Text = api.GetPnWOpt("sagten", "deftension")
                    txtTable_TextChanged(Nothing, Nothing)
            End Select

            txtSpan.Text = api.GetPnWOpt("sagten", "defspan")
            ' The third argument is the fallback, so the temperature boxes default to the standard
            ' temperature text.
            txtActTemp.Text = api.GetPnWOpt("sagten", "nowindtemp", lblStdTemp.Text)
            txtVert.Text = 0
            ' MES starts equal to the span, and txtSpan_TextChanged keeps copying the span into
            ' it.
            txtMES.Text = txtSpan.Text
            txtWind1.Text = api.GetPnWOpt("windloads", "cond_wind1", "500")
            txtWind2.Text = api.GetPnWOpt("windloads", "cond_wind2", "900")
            txtBlow.Text = api.GetPnWOpt("windloads", "cond_blow")
            txtTempWind1.Text = api.GetPnWOpt("sagten", "wind1temp", lblStdTemp.Text)
            txtTempWind2.Text = api.GetPnWOpt("sagten", "wind2temp", lblStdTemp.Text)
            txtTempBlow.Text = api.GetPnWOpt("sagten", "blowtemp", lblStdTemp.Text)

            Dim Tstr As String
            If clsBririRex.Metric Then
                Tstr = Join({"Units:", "Distances: metres", "Temperatures: °C", "Wind Pressures: " + api.WU, "Tensions: kN"}, vbCrLf)
            Else
                Tstr = Join({"Units:", "Distances: feet", "Temperatures: °F", "Wind Pressures: lbs/ft²", "Tensions: Lbs"}, vbCrLf)
            End If
            lblUnits.Text = Tstr
            ' Places the units label 15 px below btnSagField.
            lblUnits.Top = btnSagField.Top + btnSagField.Height + 15
            ' "None" becomes index 0 of each loading combo and is the initial selection.
            comboNoW.Items.Add("None")
            ComboW1.Items.Add("None")
            ComboW2.Items.Add("None")

            IceNames = api.IceList
            For Each item As String In IceNames
                comboNoW.Items.Add(item)
                ComboW1.Items.Add(item)
                ComboW2.Items.Add(item)
            Next
            comboNoW.SelectedIndex = 0
            ComboW1.SelectedIndex = 0
            ComboW2.SelectedIndex = 0
            Me.Height = _FormHt

            With dgv1
                .Columns.Add("Description", "Description")
                .Columns.Add("Result", "Result")
                .AllowUserToAddRows = False
                .AllowUserToResizeRows = False
                .RowHeadersVisible = False
                ' Description takes 70% of the grid width and Result fills the rest; copying
                ' always includes the header text.
                .Columns(0).Width = .Width * 0.7
                .Columns(1).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
                .ReadOnly = True
                .ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableAlwaysIncludeHeaderText
            End With

            If _TrialMode = False Then
                BackgroundImage = Nothing
            End If
            If CalcdSag > 0 Then
                txtSag.Text = CalcdSag.ToString
            End If
        Catch ex As Exception
            MsgBox(ex.Message, vbInformation, "Sag Tension")
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Opens the api's conductor picker; a blank or whitespace result leaves the code unchanged.
    ''' </summary>
    Private Sub txtCode_DoubleClick(sender As Object, e As EventArgs) Handles txtCode.DoubleClick
        Dim res = api.SelCond
        If res.Trim <> "" Then
            txtCode.Text = res
        End If
    End Sub

    ''' <summary>
    ''' Upper-casing rewrites Text, which re-enters this handler once. On that pass the text is
    ''' already upper case, so nothing changes and no further event fires. The caret is moved to the
    ''' end because reassigning Text resets it.
    ''' </summary>
    Private Sub txtCode_TextChanged(sender As Object, e As EventArgs) Handles txtCode.TextChanged
        Try
            txtCode.Text = txtCode.Text.ToUpper
            txtCode.SelectionStart = txtCode.Text.Length

            ' With no match, lblName1, thisCond and the drag factor all keep their previous
            ' values.
            If _CondsDB.Contains(txtCode.Text) Then
                lblName1.Text = "Name 1: " & _CondsDB.Item(txtCode.Text).name1

                ' thisCond changes when the code matches any conductor, in the working set or
                ' not, so %CBL figures use the CBL of the conductor the calculation uses.
                thisCond = _CondsDB.Item(txtCode.Text)
                ' Keeps the %CBL figure and recomputes the tension from the new CBL. For example,
                ' 25% of a CBL of 80 gives 20.00, and writing txtkN then refreshes the table box
                ' through its handler.
                If Not String.IsNullOrWhiteSpace(txtPerCBL.Text) Then
                    txtkN.Text = Math.Round(CDbl(txtPerCBL.Text) / 100 * thisCond.CBL, 2)
                End If
                ' Later api calls use this drag factor for the selected conductor.
                api.DragFactorCond = thisCond.Drag
            End If
        Catch ex As Exception
            MsgBox(ex.Message, vbInformation, "Code")
            Exit Sub
        End Try
    End Sub

    Private Sub btnCalc1_Click(sender As Object, e As EventArgs) Handles btnCalc1.Click
        ' The button runs the class-based calculation path.
        CalculateResultsUsingClass()
    End Sub

    ''' <summary>
    ''' Computes the same results directly through api calls. api.Loading is shared state that each
    ''' call reads, so the order of the assignments below decides which loading each result uses.
    ''' This routine also overwrites thisCond.
    ''' </summary>
    Private Sub CalculateResults1()
        Try
            Dim Sag As Single
            Dim TempSag As Single
            Dim Tstr1 As String
            Dim Tstr2 As String
            Dim templim As Single

            ' "None" becomes an empty string, which is the value given to api.Loading for no
            ' loading.
            Dim noiceTxt = CStr(IIf(comboNoW.Text = "None", "", comboNoW.Text))
            Dim wind1Txt = CStr(IIf(ComboW1.Text = "None", "", ComboW1.Text))
            Dim wind2Txt = CStr(IIf(ComboW2.Text = "None", "", ComboW2.Text))
            ' 32 °F and 0 °C are the same limit expressed in each unit system.
            If Not clsBririRex.Metric Then
                Tstr1 = " ft"
                Tstr2 = " lb"
                templim = 32
            Else
                Tstr1 = " m"
                Tstr2 = " kN"
                templim = 0
            End If

            ' These are warnings only; the calculation continues. Because And does not
            ' short-circuit, each temperature box is converted even when its loading is "None".
            If comboNoW.Text <> "None" And CDbl(txtActTemp.Text) > templim Then
                MsgBox("Warning - Temperature with loading is above " + templim.ToString, MsgBoxStyle.Information, "Sag Tension")
            End If
            If ComboW1.Text <> "None" And CDbl(txtTempWind1.Text) > templim Then
                MsgBox("Warning - Temperature with loading is above " + templim.ToString, MsgBoxStyle.Information, "Sag Tension")
            End If
            If ComboW2.Text <> "None" And CDbl(txtTempWind2.Text) > templim Then
                MsgBox("Warning - Temperature with loading is above " + templim.ToString, MsgBoxStyle.Information, "Sag Tension")
            End If

            api.PartialIce = 1
            api.Loading = wind1Txt
            Dim TensW1 = api.ActTensCalc(txtkN.ToSingle, CSng(txtMES.Text), CSng(txtTempWind1.Text), txtCode.Text, CSng(txtWind1.Text), CSng(txtSpan.Text), 0)
            api.Loading = wind2Txt
            Dim TensW2 = api.ActTensCalc(CSng(txtkN.Text), CSng(txtMES.Text), CSng(txtTempWind2.Text), txtCode.Text, CSng(txtWind2.Text), CSng(txtSpan.Text), 0)
            ' Runs while api.Loading still holds the wind 2 loading.
            Dim BOWindTens = api.CalcBlowout(CSng(txtVert.Text), CSng(txtSpan.Text), CSng(txtTempBlow.Text), CSng(txtkN.Text), CSng(txtMES.Text), txtCode.Text, CSng(txtBlow.Text))

            api.Loading = wind1Txt
            Dim TransW1 = api.HorCondLoad(CSng(txtSpan.Text), txtCode.Text, CSng(txtWind1.Text))
            api.Loading = wind2Txt
            Dim TransW2 = api.HorCondLoad(CSng(txtSpan.Text), txtCode.Text, CSng(txtWind2.Text))
            ' Cleared so the standard-temperature sag uses the strung tension with no loading.
            api.Loading = ""

            TempSag = api.SagCalc(txtkN.ToSingle, api.CondLoad(txtCode.Text, 0, CSng(txtSpan.Text), 0), CSng(txtSpan.Text), CSng(txtVert.Text))
            api.Loading = noiceTxt
            Dim HorTensNW = api.ActTensCalc(CSng(txtkN.Text), CSng(txtMES.Text), CSng(txtActTemp.Text), txtCode.Text, 0, CSng(txtSpan.Text), 0)

            ' Sag at the actual temperature, using the no-wind horizontal tension.
            Sag = api.SagCalc(HorTensNW, api.CondLoad(txtCode.Text, 0, CSng(txtSpan.Text), 0), CSng(txtSpan.Text), CSng(txtVert.Text))

            ' Combines the tension and the transverse load at right angles. For example, 3 and 4
            ' give 5.
            Dim TotalW1 As Single = Math.Sqrt(TensW1 ^ 2 + TransW1 ^ 2)
            Dim TotalW2 As Single = Math.Sqrt(TensW2 ^ 2 + TransW2 ^ 2)

            With dgv1
                .Rows.Clear()

                .Rows.Add("Sag @ standard temperature", CStr(TempSag) + Tstr1)
                .Rows.Add("Sag (no wind condition)", CStr(Sag) + Tstr1)
                .Rows.Add("Sag as % of span length", Math.Round(Sag / CDbl(txtSpan.Text) * 100, 2))
                .Rows.Add("Actual tension (Hor) no wind", CStr(HorTensNW) + Tstr2)
                ' %CBL is tension divided by CBL times 100. For example, 15 on a CBL of 60 gives
                ' 25.0.
                .Rows.Add("Actual tension (Hor) no wind", CStr(Math.Round(HorTensNW / thisCond.CBL * 100, 1)) + " %CBL")
                If TensionHigh(HorTensNW / thisCond.CBL * 100, thisCond.Bundled) Then
                    ' Colours the row just added, which is the %CBL row.
                    .Rows(.Rows.Count - 1).Cells(1).Style.BackColor = Color.Red
                End If
                .Rows.Add("Actual tension (Hor) Wind 1", CStr(TensW1) + Tstr2)
                .Rows.Add("Actual tension (Hor) Wind 1", CStr(Math.Round(TensW1 / thisCond.CBL * 100, 1)) + " %CBL")
                If TensionHigh(TensW1 / thisCond.CBL * 100, thisCond.Bundled) Then
                    .Rows(.Rows.Count - 1).Cells(1).Style.BackColor = Color.Red
                End If
                .Rows.Add("Actual tension (Hor) Wind 2", CStr(TensW2) + Tstr2)
                .Rows.Add("Actual tension (Hor) Wind 2", CStr(Math.Round(TensW2 / thisCond.CBL * 100, 1)) + " %CBL")
                If TensionHigh(TensW2 / thisCond.CBL * 100, thisCond.Bundled) Then
                    .Rows(.Rows.Count - 1).Cells(1).Style.BackColor = Color.Red
                End If

                .Rows.Add("Blowout", CStr(BOWindTens) + Tstr1)
                .Rows.Add("Transverse load 1", CStr(TransW1) + Tstr2)
                .Rows.Add("Transverse load 2", CStr(TransW2) + Tstr2)
                .Rows.Add("Total load 1", CStr(Math.Round(TotalW1, 2)) + Tstr2)
                .Rows.Add("Total load 2", CStr(Math.Round(TotalW2, 2)) + Tstr2)

                ' Loading is set before GetCondParams so that Mass reflects it. After this block
                ' thisCond holds the wind 2 parameters.
                api.Loading = noiceTxt
                thisCond = api.GetCondParams(txtCode.Text)
                Dim Uplifts = api.CalcUplift(CSng(txtSpan.Text), CSng(txtVert.Text), Sag, HorTensNW, thisCond.Mass)
                ' Negated so that an uplift value is shown as a download.
                .Rows.Add("Vertical download, no wind (left pole)", CStr(Math.Round(-1 * Uplifts.Item1, 2)) + Tstr2)
                .Rows.Add("Vertical download, no wind (right pole)", CStr(Math.Round(-1 * Uplifts.Item2, 2)) + Tstr2)

                api.Loading = wind1Txt
                thisCond = api.GetCondParams(txtCode.Text)
                Uplifts = api.CalcUplift(CSng(txtSpan.Text), CSng(txtVert.Text), Sag, TensW1, thisCond.Mass)
                .Rows.Add("Vertical download, wind 1 (left pole)", CStr(Math.Round(-1 * Uplifts.Item1, 2)) + Tstr2)
                .Rows.Add("Vertical download, wind 1 (right pole)", CStr(Math.Round(-1 * Uplifts.Item2, 2)) + Tstr2)

                api.Loading = wind2Txt
                thisCond = api.GetCondParams(txtCode.Text)
                Uplifts = api.CalcUplift(CSng(txtSpan.Text), CSng(txtVert.Text), Sag, TensW2, thisCond.Mass)
                .Rows.Add("Vertical download, wind 2 (left pole)", CStr(Math.Round(-1 * Uplifts.Item1, 2)) + Tstr2)
                .Rows.Add("Vertical download, wind 2 (right pole)", CStr(Math.Round(-1 * Uplifts.Item2, 2)) + Tstr2)
            End With

        Catch ex As Exception
            MsgBox(ex.Message, vbInformation, MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub

    ''' <summary>
    ''' Fills a clsSagTenCalc from the input boxes and shows its results. A blank or non-numeric box
    ''' makes CSng throw before Rows.Clear, so the grid keeps its old rows and a message titled with
    ''' the method name appears.
    ''' </summary>
    Private Sub CalculateResultsUsingClass()
        Try
            Dim tens_ As clsSagTenCalc

            tens_ = New clsSagTenCalc(api)

            With tens_
                .ActTemp = CSng(txtActTemp.Text)
                .BlowoutTemp = CSng(txtTempBlow.Text)
                .BlowoutWindPress = CSng(txtBlow.Text)
                .CondCode = txtCode.Text
                .MES = CSng(txtMES.Text)
                ' The combo text is passed as shown, including "None".
                .NoWindLoading = comboNoW.Text
                .SpanLen = CSng(txtSpan.Text)
                .TensionkN = CSng(txtkN.Text)
                .VertDiff = CSng(txtVert.Text)
                .Wind1Loading = ComboW1.Text
                .Wind1Temp = CSng(txtTempWind1.Text)
                .Wind1WindPressure = CSng(txtWind1.Text)
                .Wind2Loading = ComboW2.Text
                .Wind2Temp = CSng(txtTempWind2.Text)
                .Wind2WindPressure = CSng(txtWind2.Text)
            End With

            ' Returns a nested tuple of 16 values: Item1 to Item7, then Rest.Item1 to Rest.Item7,
            ' then Rest.Rest.Item1 and Item2, read in that order below.
            Dim tulple = tens_.CalculateResults

            Dim Tstr1 As String
            Dim Tstr2 As String

            If Not clsBririRex.Metric Then
                Tstr1 = " ft"
                Tstr2 = " lb"
            Else
                Tstr1 = " m"
                Tstr2 = " kN"
            End If

            With dgv1
                .Rows.Clear()

                .Rows.Add("Sag @ standard temperature", CStr(tulple.Item1) + Tstr1)
                .Rows.Add("Sag (no wind condition)", CStr(tulple.Item2) + Tstr1)
                ' Sag divided by span times 100. For example, a sag of 1.5 on a 100 span gives
                ' 1.5.
                .Rows.Add("Sag as % of span length", Math.Round(tulple.Item2 / CDbl(txtSpan.Text) * 100, 2))
                .Rows.Add("Actual tension (Hor) no wind", CStr(tulple.Item3) + Tstr2)
                ' CBL and Bundled come from the form's thisCond, not from the calculation object.
                .Rows.Add("Actual tension (Hor) no wind", CStr(Math.Round(tulple.Item3 / thisCond.CBL * 100, 1)) + " %CBL")
                If TensionHigh(tulple.Item3 / thisCond.CBL * 100, thisCond.Bundled) Then
                    .Rows(.Rows.Count - 1).Cells(1).Style.BackColor = Color.Red
                End If
                .Rows.Add("Actual tension (Hor) Wind 1", CStr(tulple.Item4) + Tstr2)
                .Rows.Add("Actual tension (Hor) Wind 1", CStr(Math.Round(tulple.Item4 / thisCond.CBL * 100, 1)) + " %CBL")
                If TensionHigh(tulple.Item4 / thisCond.CBL * 100, thisCond.Bundled) Then
                    .Rows(.Rows.Count - 1).Cells(1).Style.BackColor = Color.Red
                End If
                .Rows.Add("Actual tension (Hor) Wind 2", CStr(tulple.Item5) + Tstr2)
                .Rows.Add("Actual tension (Hor) Wind 2", CStr(Math.Round(tulple.Item5 / thisCond.CBL * 100, 1)) + " %CBL")
                If TensionHigh(tulple.Item5 / thisCond.CBL * 100, thisCond.Bundled) Then
                    .Rows(.Rows.Count - 1).Cells(1).Style.BackColor = Color.Red
                End If

                .Rows.Add("Blowout", CStr(tulple.Item6) + Tstr1)
                .Rows.Add("Transverse load 1", CStr(tulple.Item7) + Tstr2)
                .Rows.Add("Transverse load 2", CStr(tulple.Rest.Item1) + Tstr2)
                .Rows.Add("Total load 1", CStr(Math.Round(tulple.Rest.Item2, 2)) + Tstr2)
                .Rows.Add("Total load 2", CStr(Math.Round(tulple.Rest.Item3, 2)) + Tstr2)
                ' The download values are written as returned, without rounding.
                .Rows.Add("Vertical download, no wind (left pole)", CStr(tulple.Rest.Item4) + Tstr2)
                .Rows.Add("Vertical download, no wind (right pole)", CStr(tulple.Rest.Item5) + Tstr2)
                .Rows.Add("Vertical download, wind 1 (left pole)", CStr(tulple.Rest.Item6) + Tstr2)
                .Rows.Add("Vertical download, wind 1 (right pole)", CStr(tulple.Rest.Item7) + Tstr2)
                .Rows.Add("Vertical download, wind 2 (left pole)", CStr(tulple.Rest.Rest.Item1) + Tstr2)
                .Rows.Add("Vertical download, wind 2 (right pole)", CStr(tulple.Rest.Rest.Item2) + Tstr2)

            End With
        Catch ex As Exception
            MsgBox(ex.Message, vbInformation, MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub

    ''' <summary>
    ''' The bundled and single-conductor limits are separate options, each defaulting to 100 when
    ''' absent. The test is strictly greater, so 100.0 is not flagged and 100.1 is. If an exception
    ''' occurs, a message is shown and the function returns the default False.
    ''' </summary>
    Private Function TensionHigh(aPer As Single, bBundled As Boolean) As Boolean
        Try
            Dim warnlimit As Single
            If bBundled Then
                warnlimit = api.GetPnWOpt("sagten", "warn-bund", 100)
            Else
                warnlimit = api.GetPnWOpt("sagten", "warning1", 100)
            End If

            If aPer > warnlimit Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            MsgBox(ex.Message, vbInformation, MethodBase.GetCurrentMethod().Name)
        End Try
    End Function

    ''' <summary>
    ''' Attached in Load. It needs thisCond's CBL and acts only when the text passes ValidSingle.
    ''' The other two handlers are detached while writing so their updates do not feed back into
    ''' this box, and Finally reattaches them even if kN2Table throws. For example, 30% of a CBL of
    ''' 90 writes 27.
    ''' </summary>
    Private Sub txtPerCBL_TextChanged(sender As Object, e As EventArgs)
        If IsNothing(thisCond) Then Exit Sub
        If txtPerCBL.ValidSingle Then
            RemoveHandler txtkN.TextChanged, AddressOf txtkN_TextChanged
            RemoveHandler txtTable.TextChanged, AddressOf txtTable_TextChanged
            Try
                txtkN.Text = Math.Round(txtPerCBL.ToSingle / 100 * thisCond.CBL, 2).ToString
                txtTable.Text = api.kN2Table(txtkN.ToSingle, txtCode.Text)
            Finally
                AddHandler txtkN.TextChanged, AddressOf txtkN_TextChanged
                AddHandler txtTable.TextChanged, AddressOf txtTable_TextChanged
            End Try
        End If
    End Sub

    Private Sub btnCalcStr_Click(sender As Object, e As EventArgs) Handles btnCalcStr.Click
        GetStrTens()
    End Sub

    ''' <summary>
    ''' Turns the measured sag into a stringing tension at the actual temperature, then shows it as
    ''' %CBL and as a table value.
    ''' </summary>
    Private Sub GetStrTens()
        Try
            Dim StrTens = api.StrTensfromSag(CSng(txtSag.Text), CSng(txtActTemp.Text), CSng(txtSpan.Text), txtCode.Text, CSng(txtMES.Text), CSng(txtVert.Text))
            Dim Tstr1 As String
            If clsBririRex.Metric = False Then
                Tstr1 = " lbs"
            Else
                Tstr1 = " kN"
            End If
            With dgv1
                .Rows.Clear()
                .Rows.Add("Stringing Tension", CStr(Math.Round(StrTens, 2)) + Tstr1)
                .Rows.Add("%CBL", Math.Round(StrTens / thisCond.CBL * 100, 1))
                ' The table lookup uses thisCond.Code rather than the code box text.
                .Rows.Add("Table", api.kN2Table(StrTens, thisCond.Code))
            End With
        Catch ex As Exception
            MsgBox(ex.Message, vbInformation, "Calculate tension")
        End Try
    End Sub

    Private Sub txtSpan_TextChanged(sender As Object, e As EventArgs) Handles txtSpan.TextChanged
        ' Every span edit overwrites MES, so a custom MES must be entered after the span.
        txtMES.Text = txtSpan.Text

    End Sub

    ''' <summary>
    ''' A click on any of the three loading combos clears the results grid.
    ''' </summary>
    Private Sub comboNoW_MouseClick(sender As Object, e As MouseEventArgs) Handles comboNoW.MouseClick, ComboW1.MouseClick, ComboW2.MouseClick
        dgv1.Rows.Clear()
    End Sub

    ''' <summary>
    ''' The %CBL rounding places come from the percblplaces option, defaulting to 0. For example, 27
    ''' on a CBL of 90 gives 30. The other two handlers are unhooked while writing, as in
    ''' txtPerCBL_TextChanged.
    ''' </summary>
    Private Sub txtkN_TextChanged(sender As Object, e As EventArgs)
        Try
            If txtkN.ValidSingle Then
                RemoveHandler txtPerCBL.TextChanged, AddressOf txtPerCBL_TextChanged
                RemoveHandler txtTable.TextChanged, AddressOf txtTable_TextChanged
                Try
                    Dim dec = CInt(api.GetPnWOpt("sagten", "percblplaces", "0"))
                    txtPerCBL.Text = Math.Round(txtkN.ToSingle / thisCond.CBL * 100, dec).ToString
                    txtTable.Text = api.kN2Table(txtkN.ToSingle, txtCode.Text)
                Finally
                    AddHandler txtPerCBL.TextChanged, AddressOf txtPerCBL_TextChanged
                    AddHandler txtTable.TextChanged, AddressOf txtTable_TextChanged
                End Try
            End If

        Catch ex As Exception
            MsgBox(ex.Message, vbInformation, "Sag calc")
        End Try
    End Sub

    Private Sub frmSagTen_Resize(sender As Object, e As EventArgs) Handles Me.Resize
    End Sub

    Private Sub frmSagTen_ResizeEnd(sender As Object, e As EventArgs) Handles Me.ResizeEnd
    End Sub

    ''' <summary>
    ''' Acts only when api.TableValid accepts the text. It converts the table value to tension
    ''' first, then derives %CBL from that tension.
    ''' </summary>
    Private Sub txtTable_TextChanged(sender As Object, e As EventArgs)
        Try
            If api.TableValid(txtTable.Text) Then
                RemoveHandler txtPerCBL.TextChanged, AddressOf txtPerCBL_TextChanged
                RemoveHandler txtkN.TextChanged, AddressOf txtkN_TextChanged
                Try
                    Dim newkN = api.TabletokN(txtTable.Text, txtCode.Text)
                    txtkN.Text = newkN.ToString
                    Dim dec = CInt(api.GetPnWOpt("sagten", "percblplaces", "0"))
                    txtPerCBL.Text = Math.Round(newkN / thisCond.CBL * 100, dec).ToString
                Finally
                    AddHandler txtPerCBL.TextChanged, AddressOf txtPerCBL_TextChanged
                    AddHandler txtkN.TextChanged, AddressOf txtkN_TextChanged
                End Try
            End If

        Catch ex As Exception
            MsgBox(ex.Message, vbInformation, MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub

    Private Sub btnSagField_Click(sender As Object, e As EventArgs) Handles btnSagField.Click
        Try
            ' The form is called late-bound through Object, and only a positive Res replaces the
            ' sag. It is handed in once and shown on every click, so it is not disposed here.
            With CObj(_SagCalcForm)
                .ShowDialog()
                ' Res is read late-bound from the dialog.
                If .Res > 0 Then
                    txtSag.Text = .Res.ToString
                End If
            End With

        Catch ex As Exception
            MsgBox(ex.Message, vbInformation, MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub

    Private Sub txtMES_DoubleClick(sender As Object, e As EventArgs) Handles txtMES.DoubleClick
        Try

            ' The MES dialog is registered in the model's open-form list before it is shown.
            Dim MEScalcFrm As New MEScalc.MEScalc

            _PnwModel.clspnwmodel.OpenForms.Add(MEScalcFrm)
            ' Makes keyboard input work when this dialog is shown from the Windows Forms host.
            ElementHost.EnableModelessKeyboardInterop(MEScalcFrm)
            MEScalcFrm.ShowDialog()
            ' The dialog's MES value is copied after it closes, with no check on how it was
            ' closed.
            txtMES.Text = MEScalcFrm.MES.ToString

        Catch ex As Exception
            MsgBox(ex.Message, vbInformation, MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub

End Class
