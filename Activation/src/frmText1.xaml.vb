' Plain window whose txt1 box shows the manual request text.
Imports System.Windows

Public Class frmText1

End Class
