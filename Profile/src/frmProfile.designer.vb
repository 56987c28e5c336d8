Partial Class frmProfile
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmProfile))
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.FileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.NewToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OpenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SaveToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SaveAsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ReportsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PDFReportToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExportToDXFToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.PoleScheduleToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ConductorScheduleToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CircuitDetailsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PolePositionsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ReportDetailsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ShowTablesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ProjectNameToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.InformationToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RemarksToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ProjectInformationToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ShareMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ShareToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ImportToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CloseToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EntitiesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.GroundlineToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ManualEntryToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ImportGndDataMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PolesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PoleSummaryToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.InsertPoleToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.InsertPoleArrayToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SelectLoadCasesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RenamePolesInSequenceToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AttachmentHeightsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DisplayTiploadsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SegmentsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DetailsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SummaryTableToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SpansSummaryTableToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DeleteAllSegmentsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TextCommentToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OtherObjectToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ClearToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.UndoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RefreshToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ZoomToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExtentsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.WindowToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RealTimePanToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ViewAllToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SetVerticalScalingToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FunctionsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MeasureToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MoveProfileRightToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CheckAllClearancesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CheckIntercircuitClearancesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RetensionSpanToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSagToMatch = New System.Windows.Forms.ToolStripMenuItem()
        Me.PLanViewToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.PDFReportIsGeneratingToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.BuildNumber = New System.Windows.Forms.ToolStripMenuItem()
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.lblInfo = New System.Windows.Forms.Label()
        Me.lblCoords = New System.Windows.Forms.Label()
        Me.timBackup = New System.Windows.Forms.Timer(Me.components)
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.PropertiesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DeletePoleToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SnapPoleLeftToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SnapPoleRightToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CondPropertiesToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.RetensionfromRclickmenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.RealTimePanToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ZoomExtentsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ZoomWindowToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CopyScreenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.SetThirdClearanceLineToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ClearThirdClearanceLineToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.lblInfo2 = New System.Windows.Forms.Label()
        Me.tmrPDF = New System.Windows.Forms.Timer(Me.components)
        Me.OffsetCurveToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuStrip1.SuspendLayout()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'MenuStrip1
        '
        Me.MenuStrip1.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileToolStripMenuItem, Me.EntitiesToolStripMenuItem, Me.RefreshToolStripMenuItem, Me.ZoomToolStripMenuItem, Me.FunctionsToolStripMenuItem, Me.PLanViewToolStripMenuItem1, Me.PDFReportIsGeneratingToolStripMenuItem, Me.BuildNumber})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(1093, 28)
        Me.MenuStrip1.TabIndex = 0
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'FileToolStripMenuItem
        '
        Me.FileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NewToolStripMenuItem, Me.OpenToolStripMenuItem, Me.SaveToolStripMenuItem, Me.SaveAsToolStripMenuItem, Me.ReportsToolStripMenuItem, Me.ShowTablesToolStripMenuItem, Me.ProjectNameToolStripMenuItem, Me.InformationToolStripMenuItem, Me.ShareMenuItem, Me.CloseToolStripMenuItem})
        Me.FileToolStripMenuItem.Name = "FileToolStripMenuItem"
        Me.FileToolStripMenuItem.Size = New System.Drawing.Size(46, 24)
        Me.FileToolStripMenuItem.Text = "File"
        '
        'NewToolStripMenuItem
        '
        Me.NewToolStripMenuItem.Name = "NewToolStripMenuItem"
        Me.NewToolStripMenuItem.Size = New System.Drawing.Size(179, 26)
        Me.NewToolStripMenuItem.Text = "New"
        '
        'OpenToolStripMenuItem
        '
        Me.OpenToolStripMenuItem.Name = "OpenToolStripMenuItem"
        Me.OpenToolStripMenuItem.Size = New System.Drawing.Size(179, 26)
        Me.OpenToolStripMenuItem.Text = "Open"
        '
        'SaveToolStripMenuItem
        '
        Me.SaveToolStripMenuItem.Name = "SaveToolStripMenuItem"
        Me.SaveToolStripMenuItem.Size = New System.Drawing.Size(179, 26)
        Me.SaveToolStripMenuItem.Text = "Save"
        '
        'SaveAsToolStripMenuItem
        '
        Me.SaveAsToolStripMenuItem.Name = "SaveAsToolStripMenuItem"
        Me.SaveAsToolStripMenuItem.Size = New System.Drawing.Size(179, 26)
        Me.SaveAsToolStripMenuItem.Text = "Save As"
        '
        'ReportsToolStripMenuItem
        '
        Me.ReportsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.PDFReportToolStripMenuItem, Me.ExportToDXFToolStripMenuItem1, Me.PoleScheduleToolStripMenuItem, Me.ConductorScheduleToolStripMenuItem, Me.CircuitDetailsToolStripMenuItem, Me.PolePositionsToolStripMenuItem, Me.ReportDetailsToolStripMenuItem})
        Me.ReportsToolStripMenuItem.Name = "ReportsToolStripMenuItem"
        Me.ReportsToolStripMenuItem.Size = New System.Drawing.Size(179, 26)
        Me.ReportsToolStripMenuItem.Text = "Reports"
        '
        'PDFReportToolStripMenuItem
        '
        Me.PDFReportToolStripMenuItem.Name = "PDFReportToolStripMenuItem"
        Me.PDFReportToolStripMenuItem.Size = New System.Drawing.Size(223, 26)
        Me.PDFReportToolStripMenuItem.Text = "PDF report"
        '
        'ExportToDXFToolStripMenuItem1
        '
        Me.ExportToDXFToolStripMenuItem1.Name = "ExportToDXFToolStripMenuItem1"
        Me.ExportToDXFToolStripMenuItem1.Size = New System.Drawing.Size(223, 26)
        Me.ExportToDXFToolStripMenuItem1.Text = "Export to CAD"
        '
        'PoleScheduleToolStripMenuItem
        '
        Me.PoleScheduleToolStripMenuItem.Name = "PoleScheduleToolStripMenuItem"
        Me.PoleScheduleToolStripMenuItem.Size = New System.Drawing.Size(223, 26)
        Me.PoleScheduleToolStripMenuItem.Text = "Pole schedule"
        '
        'ConductorScheduleToolStripMenuItem
        '
        Me.ConductorScheduleToolStripMenuItem.Name = "ConductorScheduleToolStripMenuItem"
        Me.ConductorScheduleToolStripMenuItem.Size = New System.Drawing.Size(223, 26)
        Me.ConductorScheduleToolStripMenuItem.Text = "Conductor schedule"
        '
        'CircuitDetailsToolStripMenuItem
        '
        Me.CircuitDetailsToolStripMenuItem.Name = "CircuitDetailsToolStripMenuItem"
        Me.CircuitDetailsToolStripMenuItem.Size = New System.Drawing.Size(223, 26)
        Me.CircuitDetailsToolStripMenuItem.Text = "Circuit Details"
        '
        'PolePositionsToolStripMenuItem
        '
        Me.PolePositionsToolStripMenuItem.Name = "PolePositionsToolStripMenuItem"
        Me.PolePositionsToolStripMenuItem.Size = New System.Drawing.Size(223, 26)
        Me.PolePositionsToolStripMenuItem.Text = "Pole positions"
        '
        'ReportDetailsToolStripMenuItem
        '
        Me.ReportDetailsToolStripMenuItem.Name = "ReportDetailsToolStripMenuItem"
        Me.ReportDetailsToolStripMenuItem.Size = New System.Drawing.Size(223, 26)
        Me.ReportDetailsToolStripMenuItem.Text = "Report details"
        '
        'ShowTablesToolStripMenuItem
        '
        Me.ShowTablesToolStripMenuItem.Name = "ShowTablesToolStripMenuItem"
        Me.ShowTablesToolStripMenuItem.Size = New System.Drawing.Size(179, 26)
        Me.ShowTablesToolStripMenuItem.Text = "Show tables"
        Me.ShowTablesToolStripMenuItem.Visible = False
        '
        'ProjectNameToolStripMenuItem
        '
        Me.ProjectNameToolStripMenuItem.Name = "ProjectNameToolStripMenuItem"
        Me.ProjectNameToolStripMenuItem.Size = New System.Drawing.Size(179, 26)
        Me.ProjectNameToolStripMenuItem.Text = "Project name"
        '
        'InformationToolStripMenuItem
        '
        Me.InformationToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.RemarksToolStripMenuItem, Me.ProjectInformationToolStripMenuItem})
        Me.InformationToolStripMenuItem.Name = "InformationToolStripMenuItem"
        Me.InformationToolStripMenuItem.Size = New System.Drawing.Size(179, 26)
        Me.InformationToolStripMenuItem.Text = "Information"
        '
        'RemarksToolStripMenuItem
        '
        Me.RemarksToolStripMenuItem.Name = "RemarksToolStripMenuItem"
        Me.RemarksToolStripMenuItem.Size = New System.Drawing.Size(220, 26)
        Me.RemarksToolStripMenuItem.Text = "Remarks"
        '
        'ProjectInformationToolStripMenuItem
        '
        Me.ProjectInformationToolStripMenuItem.Name = "ProjectInformationToolStripMenuItem"
        Me.ProjectInformationToolStripMenuItem.Size = New System.Drawing.Size(220, 26)
        Me.ProjectInformationToolStripMenuItem.Text = "Project Information"
        '
        'ShareMenuItem
        '
        Me.ShareMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ShareToolStripMenuItem, Me.ImportToolStripMenuItem})
        Me.ShareMenuItem.Name = "ShareMenuItem"
        Me.ShareMenuItem.Size = New System.Drawing.Size(179, 26)
        Me.ShareMenuItem.Text = "Sharing"
        '
        'ShareToolStripMenuItem
        '
        Me.ShareToolStripMenuItem.Name = "ShareToolStripMenuItem"
        Me.ShareToolStripMenuItem.Size = New System.Drawing.Size(137, 26)
        Me.ShareToolStripMenuItem.Text = "Share"
        '
        'ImportToolStripMenuItem
        '
        Me.ImportToolStripMenuItem.Name = "ImportToolStripMenuItem"
        Me.ImportToolStripMenuItem.Size = New System.Drawing.Size(137, 26)
        Me.ImportToolStripMenuItem.Text = "Import"
        Me.ImportToolStripMenuItem.Visible = False
        '
        'CloseToolStripMenuItem
        '
        Me.CloseToolStripMenuItem.Name = "CloseToolStripMenuItem"
        Me.CloseToolStripMenuItem.Size = New System.Drawing.Size(179, 26)
        Me.CloseToolStripMenuItem.Text = "Close"
        '
        'EntitiesToolStripMenuItem
        '
        Me.EntitiesToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.GroundlineToolStripMenuItem, Me.PolesToolStripMenuItem, Me.SegmentsToolStripMenuItem, Me.TextCommentToolStripMenuItem, Me.OtherObjectToolStripMenuItem, Me.ClearToolStripMenuItem, Me.UndoToolStripMenuItem})
        Me.EntitiesToolStripMenuItem.Name = "EntitiesToolStripMenuItem"
        Me.EntitiesToolStripMenuItem.Size = New System.Drawing.Size(71, 24)
        Me.EntitiesToolStripMenuItem.Text = "Entities"
        '
        'GroundlineToolStripMenuItem
        '
        Me.GroundlineToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ManualEntryToolStripMenuItem, Me.ImportGndDataMenuItem})
        Me.GroundlineToolStripMenuItem.Name = "GroundlineToolStripMenuItem"
        Me.GroundlineToolStripMenuItem.Size = New System.Drawing.Size(186, 26)
        Me.GroundlineToolStripMenuItem.Text = "Groundline"
        '
        'ManualEntryToolStripMenuItem
        '
        Me.ManualEntryToolStripMenuItem.Name = "ManualEntryToolStripMenuItem"
        Me.ManualEntryToolStripMenuItem.Size = New System.Drawing.Size(288, 26)
        Me.ManualEntryToolStripMenuItem.Text = "Summary table/ Manual entry"
        '
        'ImportGndDataMenuItem
        '
        Me.ImportGndDataMenuItem.Name = "ImportGndDataMenuItem"
        Me.ImportGndDataMenuItem.Size = New System.Drawing.Size(288, 26)
        Me.ImportGndDataMenuItem.Text = "Import ground data file"
        '
        'PolesToolStripMenuItem
        '
        Me.PolesToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.PoleSummaryToolStripMenuItem, Me.InsertPoleToolStripMenuItem, Me.InsertPoleArrayToolStripMenuItem, Me.SelectLoadCasesToolStripMenuItem, Me.RenamePolesInSequenceToolStripMenuItem, Me.AttachmentHeightsToolStripMenuItem, Me.DisplayTiploadsToolStripMenuItem})
        Me.PolesToolStripMenuItem.Name = "PolesToolStripMenuItem"
        Me.PolesToolStripMenuItem.Size = New System.Drawing.Size(186, 26)
        Me.PolesToolStripMenuItem.Text = "Poles"
        '
        'PoleSummaryToolStripMenuItem
        '
        Me.PoleSummaryToolStripMenuItem.Name = "PoleSummaryToolStripMenuItem"
        Me.PoleSummaryToolStripMenuItem.Size = New System.Drawing.Size(318, 26)
        Me.PoleSummaryToolStripMenuItem.Text = "Pole summary table/ Manual entry"
        '
        'InsertPoleToolStripMenuItem
        '
        Me.InsertPoleToolStripMenuItem.Name = "InsertPoleToolStripMenuItem"
        Me.InsertPoleToolStripMenuItem.Size = New System.Drawing.Size(318, 26)
        Me.InsertPoleToolStripMenuItem.Text = "Click and drop Pole"
        '
        'InsertPoleArrayToolStripMenuItem
        '
        Me.InsertPoleArrayToolStripMenuItem.Name = "InsertPoleArrayToolStripMenuItem"
        Me.InsertPoleArrayToolStripMenuItem.Size = New System.Drawing.Size(318, 26)
        Me.InsertPoleArrayToolStripMenuItem.Text = "Insert Pole Array"
        '
        'SelectLoadCasesToolStripMenuItem
        '
        Me.SelectLoadCasesToolStripMenuItem.Name = "SelectLoadCasesToolStripMenuItem"
        Me.SelectLoadCasesToolStripMenuItem.Size = New System.Drawing.Size(318, 26)
        Me.SelectLoadCasesToolStripMenuItem.Text = "Select Load cases"
        '
        'RenamePolesInSequenceToolStripMenuItem
        '
        Me.RenamePolesInSequenceToolStripMenuItem.Name = "RenamePolesInSequenceToolStripMenuItem"
        Me.RenamePolesInSequenceToolStripMenuItem.Size = New System.Drawing.Size(318, 26)
        Me.RenamePolesInSequenceToolStripMenuItem.Text = "Rename Poles in sequence"
        '
        'AttachmentHeightsToolStripMenuItem
        '
        Me.AttachmentHeightsToolStripMenuItem.Name = "AttachmentHeightsToolStripMenuItem"
        Me.AttachmentHeightsToolStripMenuItem.Size = New System.Drawing.Size(318, 26)
        Me.AttachmentHeightsToolStripMenuItem.Text = "Attachment Heights"
        '
        'DisplayTiploadsToolStripMenuItem
        '
        Me.DisplayTiploadsToolStripMenuItem.Name = "DisplayTiploadsToolStripMenuItem"
        Me.DisplayTiploadsToolStripMenuItem.Size = New System.Drawing.Size(318, 26)
        Me.DisplayTiploadsToolStripMenuItem.Text = "Display Tiploads"
        '
        'SegmentsToolStripMenuItem
        '
        Me.SegmentsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.DetailsToolStripMenuItem, Me.SummaryTableToolStripMenuItem, Me.SpansSummaryTableToolStripMenuItem, Me.DeleteAllSegmentsToolStripMenuItem})
        Me.SegmentsToolStripMenuItem.Name = "SegmentsToolStripMenuItem"
        Me.SegmentsToolStripMenuItem.Size = New System.Drawing.Size(186, 26)
        Me.SegmentsToolStripMenuItem.Text = "Conductors"
        '
        'DetailsToolStripMenuItem
        '
        Me.DetailsToolStripMenuItem.Name = "DetailsToolStripMenuItem"
        Me.DetailsToolStripMenuItem.Size = New System.Drawing.Size(255, 26)
        Me.DetailsToolStripMenuItem.Text = "Add/ Edit/View details"
        '
        'SummaryTableToolStripMenuItem
        '
        Me.SummaryTableToolStripMenuItem.Name = "SummaryTableToolStripMenuItem"
        Me.SummaryTableToolStripMenuItem.Size = New System.Drawing.Size(255, 26)
        Me.SummaryTableToolStripMenuItem.Text = "Segment Summary table"
        '
        'SpansSummaryTableToolStripMenuItem
        '
        Me.SpansSummaryTableToolStripMenuItem.Name = "SpansSummaryTableToolStripMenuItem"
        Me.SpansSummaryTableToolStripMenuItem.Size = New System.Drawing.Size(255, 26)
        Me.SpansSummaryTableToolStripMenuItem.Text = "Spans Summary table"
        '
        'DeleteAllSegmentsToolStripMenuItem
        '
        Me.DeleteAllSegmentsToolStripMenuItem.Name = "DeleteAllSegmentsToolStripMenuItem"
        Me.DeleteAllSegmentsToolStripMenuItem.Size = New System.Drawing.Size(255, 26)
        Me.DeleteAllSegmentsToolStripMenuItem.Text = "Delete all segments"
        '
        'TextCommentToolStripMenuItem
        '
        Me.TextCommentToolStripMenuItem.Name = "TextCommentToolStripMenuItem"
        Me.TextCommentToolStripMenuItem.Size = New System.Drawing.Size(186, 26)
        Me.TextCommentToolStripMenuItem.Text = "Text comment"
        '
        'OtherObjectToolStripMenuItem
        '
        Me.OtherObjectToolStripMenuItem.Name = "OtherObjectToolStripMenuItem"
        Me.OtherObjectToolStripMenuItem.Size = New System.Drawing.Size(186, 26)
        Me.OtherObjectToolStripMenuItem.Text = "Other object"
        '
        'ClearToolStripMenuItem
        '
        Me.ClearToolStripMenuItem.Name = "ClearToolStripMenuItem"
        Me.ClearToolStripMenuItem.Size = New System.Drawing.Size(186, 26)
        Me.ClearToolStripMenuItem.Text = "Clear Profile"
        '
        'UndoToolStripMenuItem
        '
        Me.UndoToolStripMenuItem.Name = "UndoToolStripMenuItem"
        Me.UndoToolStripMenuItem.Size = New System.Drawing.Size(186, 26)
        Me.UndoToolStripMenuItem.Text = "Undo"
        '
        'RefreshToolStripMenuItem
        '
        Me.RefreshToolStripMenuItem.Name = "RefreshToolStripMenuItem"
        Me.RefreshToolStripMenuItem.Size = New System.Drawing.Size(72, 24)
        Me.RefreshToolStripMenuItem.Text = "Refresh"
        '
        'ZoomToolStripMenuItem
        '
        Me.ZoomToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ExtentsToolStripMenuItem, Me.WindowToolStripMenuItem, Me.RealTimePanToolStripMenuItem, Me.ViewAllToolStripMenuItem, Me.SetVerticalScalingToolStripMenuItem})
        Me.ZoomToolStripMenuItem.Name = "ZoomToolStripMenuItem"
        Me.ZoomToolStripMenuItem.Size = New System.Drawing.Size(63, 24)
        Me.ZoomToolStripMenuItem.Text = "Zoom"
        '
        'ExtentsToolStripMenuItem
        '
        Me.ExtentsToolStripMenuItem.Name = "ExtentsToolStripMenuItem"
        Me.ExtentsToolStripMenuItem.Size = New System.Drawing.Size(216, 26)
        Me.ExtentsToolStripMenuItem.Text = "Extents"
        '
        'WindowToolStripMenuItem
        '
        Me.WindowToolStripMenuItem.Name = "WindowToolStripMenuItem"
        Me.WindowToolStripMenuItem.Size = New System.Drawing.Size(216, 26)
        Me.WindowToolStripMenuItem.Text = "Window"
        '
        'RealTimePanToolStripMenuItem
        '
        Me.RealTimePanToolStripMenuItem.Name = "RealTimePanToolStripMenuItem"
        Me.RealTimePanToolStripMenuItem.Size = New System.Drawing.Size(216, 26)
        Me.RealTimePanToolStripMenuItem.Text = "Real time Pan"
        '
        'ViewAllToolStripMenuItem
        '
        Me.ViewAllToolStripMenuItem.Name = "ViewAllToolStripMenuItem"
        Me.ViewAllToolStripMenuItem.Size = New System.Drawing.Size(216, 26)
        Me.ViewAllToolStripMenuItem.Text = "View All"
        '
        'SetVerticalScalingToolStripMenuItem
        '
        Me.SetVerticalScalingToolStripMenuItem.Name = "SetVerticalScalingToolStripMenuItem"
        Me.SetVerticalScalingToolStripMenuItem.Size = New System.Drawing.Size(216, 26)
        Me.SetVerticalScalingToolStripMenuItem.Text = "Set Vertical scaling"
        '
        'FunctionsToolStripMenuItem
        '
        Me.FunctionsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MeasureToolStripMenuItem, Me.MoveProfileRightToolStripMenuItem, Me.CheckAllClearancesToolStripMenuItem, Me.CheckIntercircuitClearancesToolStripMenuItem, Me.RetensionSpanToolStripMenuItem, Me.mnuSagToMatch})
        Me.FunctionsToolStripMenuItem.Name = "FunctionsToolStripMenuItem"
        Me.FunctionsToolStripMenuItem.Size = New System.Drawing.Size(85, 24)
        Me.FunctionsToolStripMenuItem.Text = "Functions"
        '
        'MeasureToolStripMenuItem
        '
        Me.MeasureToolStripMenuItem.Name = "MeasureToolStripMenuItem"
        Me.MeasureToolStripMenuItem.Size = New System.Drawing.Size(278, 26)
        Me.MeasureToolStripMenuItem.Text = "Measure"
        '
        'MoveProfileRightToolStripMenuItem
        '
        Me.MoveProfileRightToolStripMenuItem.Name = "MoveProfileRightToolStripMenuItem"
        Me.MoveProfileRightToolStripMenuItem.Size = New System.Drawing.Size(278, 26)
        Me.MoveProfileRightToolStripMenuItem.Text = "Move profile right"
        '
        'CheckAllClearancesToolStripMenuItem
        '
        Me.CheckAllClearancesToolStripMenuItem.Name = "CheckAllClearancesToolStripMenuItem"
        Me.CheckAllClearancesToolStripMenuItem.Size = New System.Drawing.Size(278, 26)
        Me.CheckAllClearancesToolStripMenuItem.Text = "Check all clearances"
        '
        'CheckIntercircuitClearancesToolStripMenuItem
        '
        Me.CheckIntercircuitClearancesToolStripMenuItem.Name = "CheckIntercircuitClearancesToolStripMenuItem"
        Me.CheckIntercircuitClearancesToolStripMenuItem.Size = New System.Drawing.Size(278, 26)
        Me.CheckIntercircuitClearancesToolStripMenuItem.Text = "Check Intercircuit clearances"
        '
        'RetensionSpanToolStripMenuItem
        '
        Me.RetensionSpanToolStripMenuItem.Name = "RetensionSpanToolStripMenuItem"
        Me.RetensionSpanToolStripMenuItem.Size = New System.Drawing.Size(278, 26)
        Me.RetensionSpanToolStripMenuItem.Text = "Retension span"
        '
        'mnuSagToMatch
        '
        Me.mnuSagToMatch.Name = "mnuSagToMatch"
        Me.mnuSagToMatch.Size = New System.Drawing.Size(278, 26)
        Me.mnuSagToMatch.Text = "Sag to Match Span"
        '
        'PLanViewToolStripMenuItem1
        '
        Me.PLanViewToolStripMenuItem1.Name = "PLanViewToolStripMenuItem1"
        Me.PLanViewToolStripMenuItem1.Size = New System.Drawing.Size(87, 24)
        Me.PLanViewToolStripMenuItem1.Text = "Plan View"
        '
        'PDFReportIsGeneratingToolStripMenuItem
        '
        Me.PDFReportIsGeneratingToolStripMenuItem.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.PDFReportIsGeneratingToolStripMenuItem.ForeColor = System.Drawing.Color.Blue
        Me.PDFReportIsGeneratingToolStripMenuItem.Name = "PDFReportIsGeneratingToolStripMenuItem"
        Me.PDFReportIsGeneratingToolStripMenuItem.Size = New System.Drawing.Size(184, 24)
        Me.PDFReportIsGeneratingToolStripMenuItem.Text = "PDF report is generating"
        Me.PDFReportIsGeneratingToolStripMenuItem.Visible = False
        '
        'BuildNumber
        '
        Me.BuildNumber.Name = "BuildNumber"
        Me.BuildNumber.Size = New System.Drawing.Size(158, 24)
        Me.BuildNumber.Text = "ToolStripMenuItem1"
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'lblInfo
        '
        Me.lblInfo.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblInfo.Location = New System.Drawing.Point(952, 165)
        Me.lblInfo.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblInfo.Name = "lblInfo"
        Me.lblInfo.Size = New System.Drawing.Size(141, 134)
        Me.lblInfo.TabIndex = 1
        '
        'lblCoords
        '
        Me.lblCoords.Location = New System.Drawing.Point(952, 30)
        Me.lblCoords.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblCoords.Name = "lblCoords"
        Me.lblCoords.Size = New System.Drawing.Size(140, 75)
        Me.lblCoords.TabIndex = 2
        Me.lblCoords.Text = "Mouse Position:"
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.PropertiesToolStripMenuItem, Me.DeletePoleToolStripMenuItem, Me.SnapPoleLeftToolStripMenuItem, Me.SnapPoleRightToolStripMenuItem, Me.CondPropertiesToolStripMenuItem1, Me.RetensionfromRclickmenu, Me.ToolStripSeparator1, Me.RealTimePanToolStripMenuItem1, Me.ZoomExtentsToolStripMenuItem, Me.ZoomWindowToolStripMenuItem, Me.CopyScreenToolStripMenuItem, Me.ToolStripSeparator2, Me.SetThirdClearanceLineToolStripMenuItem, Me.ClearThirdClearanceLineToolStripMenuItem, Me.OffsetCurveToolStripMenuItem})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(243, 356)
        '
        'PropertiesToolStripMenuItem
        '
        Me.PropertiesToolStripMenuItem.Name = "PropertiesToolStripMenuItem"
        Me.PropertiesToolStripMenuItem.Size = New System.Drawing.Size(242, 24)
        Me.PropertiesToolStripMenuItem.Text = "Pole Properties"
        '
        'DeletePoleToolStripMenuItem
        '
        Me.DeletePoleToolStripMenuItem.Name = "DeletePoleToolStripMenuItem"
        Me.DeletePoleToolStripMenuItem.Size = New System.Drawing.Size(242, 24)
        Me.DeletePoleToolStripMenuItem.Text = "Delete pole"
        '
        'SnapPoleLeftToolStripMenuItem
        '
        Me.SnapPoleLeftToolStripMenuItem.Name = "SnapPoleLeftToolStripMenuItem"
        Me.SnapPoleLeftToolStripMenuItem.Size = New System.Drawing.Size(242, 24)
        Me.SnapPoleLeftToolStripMenuItem.Text = "Snap pole Left"
        '
        'SnapPoleRightToolStripMenuItem
        '
        Me.SnapPoleRightToolStripMenuItem.Name = "SnapPoleRightToolStripMenuItem"
        Me.SnapPoleRightToolStripMenuItem.Size = New System.Drawing.Size(242, 24)
        Me.SnapPoleRightToolStripMenuItem.Text = "Snap pole Right"
        '
        'CondPropertiesToolStripMenuItem1
        '
        Me.CondPropertiesToolStripMenuItem1.Name = "CondPropertiesToolStripMenuItem1"
        Me.CondPropertiesToolStripMenuItem1.Size = New System.Drawing.Size(242, 24)
        Me.CondPropertiesToolStripMenuItem1.Text = "Conductor Properties"
        '
        'RetensionfromRclickmenu
        '
        Me.RetensionfromRclickmenu.Name = "RetensionfromRclickmenu"
        Me.RetensionfromRclickmenu.Size = New System.Drawing.Size(242, 24)
        Me.RetensionfromRclickmenu.Text = "Retension Span"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(239, 6)
        '
        'RealTimePanToolStripMenuItem1
        '
        Me.RealTimePanToolStripMenuItem1.Name = "RealTimePanToolStripMenuItem1"
        Me.RealTimePanToolStripMenuItem1.Size = New System.Drawing.Size(242, 24)
        Me.RealTimePanToolStripMenuItem1.Text = "Real Time Pan"
        '
        'ZoomExtentsToolStripMenuItem
        '
        Me.ZoomExtentsToolStripMenuItem.Name = "ZoomExtentsToolStripMenuItem"
        Me.ZoomExtentsToolStripMenuItem.Size = New System.Drawing.Size(242, 24)
        Me.ZoomExtentsToolStripMenuItem.Text = "Zoom Extents"
        '
        'ZoomWindowToolStripMenuItem
        '
        Me.ZoomWindowToolStripMenuItem.Name = "ZoomWindowToolStripMenuItem"
        Me.ZoomWindowToolStripMenuItem.Size = New System.Drawing.Size(242, 24)
        Me.ZoomWindowToolStripMenuItem.Text = "Zoom Window"
        '
        'CopyScreenToolStripMenuItem
        '
        Me.CopyScreenToolStripMenuItem.Name = "CopyScreenToolStripMenuItem"
        Me.CopyScreenToolStripMenuItem.Size = New System.Drawing.Size(242, 24)
        Me.CopyScreenToolStripMenuItem.Text = "Copy screen"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(239, 6)
        '
        'SetThirdClearanceLineToolStripMenuItem
        '
        Me.SetThirdClearanceLineToolStripMenuItem.Name = "SetThirdClearanceLineToolStripMenuItem"
        Me.SetThirdClearanceLineToolStripMenuItem.Size = New System.Drawing.Size(242, 24)
        Me.SetThirdClearanceLineToolStripMenuItem.Text = "Set third clearance line"
        '
        'ClearThirdClearanceLineToolStripMenuItem
        '
        Me.ClearThirdClearanceLineToolStripMenuItem.Name = "ClearThirdClearanceLineToolStripMenuItem"
        Me.ClearThirdClearanceLineToolStripMenuItem.Size = New System.Drawing.Size(242, 24)
        Me.ClearThirdClearanceLineToolStripMenuItem.Text = "Clear third clearance line"
        '
        'lblInfo2
        '
        Me.lblInfo2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblInfo2.Location = New System.Drawing.Point(952, 386)
        Me.lblInfo2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblInfo2.Name = "lblInfo2"
        Me.lblInfo2.Size = New System.Drawing.Size(141, 172)
        Me.lblInfo2.TabIndex = 3
        '
        'OffsetCurveToolStripMenuItem
        '
        Me.OffsetCurveToolStripMenuItem.Name = "OffsetCurveToolStripMenuItem"
        Me.OffsetCurveToolStripMenuItem.Size = New System.Drawing.Size(242, 24)
        Me.OffsetCurveToolStripMenuItem.Text = "Offset Curve"
        '
        'frmProfile
        '
        Me.AllowDrop = True
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1093, 557)
        Me.Controls.Add(Me.lblInfo2)
        Me.Controls.Add(Me.lblCoords)
        Me.Controls.Add(Me.lblInfo)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.Name = "frmProfile"
        Me.ShowInTaskbar = False
        Me.Text = APP_NAME
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
