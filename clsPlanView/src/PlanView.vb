''' <summary>
''' Declares a public class that has no members and no behaviour of its own.
''' </summary>
Public Class PlanView

End Class
