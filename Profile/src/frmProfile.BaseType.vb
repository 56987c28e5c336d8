Option Explicit On

Imports clsProfileCommon
Imports clsProfileCommon.FileAttributes
Imports Profile.frmProfile
Imports Microsoft.Win32

Imports System.Xml.Serialization
Imports Microsoft.VisualBasic
Imports System.Windows.Forms
Imports System.Media
Imports PNWCommon
Imports Structures                  'Allow for structures
Imports SetFilter

Imports System.Windows

Imports System.Drawing.Imaging
Imports clsDXF
Imports TipLoadModule
Imports System.Threading
Imports MigraDoc.DocumentObjectModel
Imports MigraDoc.Rendering
Imports MigraDoc.DocumentObjectModel.Tables
Imports Profile.clsLocation
Imports Profile.modProjects
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.ToolBar
Imports PnWCommon2

Imports Excel = Microsoft.Office.Interop.Excel
Imports Word = Microsoft.Office.Interop.Word
Imports TipLoad
Imports ProfilerWPFwindows
Imports PDFthumbnail

Partial Public Class frmProfile
   Inherits System.Windows.Forms.Form
End Class
