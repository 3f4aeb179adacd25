Namespace DataDynamics.ActiveReports
Public Class ActiveReport
  Public Class FetchEventArgs
    Public EOF As Boolean
  End Class
  Public Event DataInitialize(sender As Object, e As System.EventArgs)
  Public Event FetchData(sender As Object, e As FetchEventArgs)
  Public Sub LoadLayout(t As System.Type, n As String)
  End Sub
  Public Function Sections(n As String) As Section
    Return Nothing
  End Function
  Public Fields As New FieldCollection
End Class
Public Class FieldCollection
  Default Public ReadOnly Property Item(n As String) As Field
    Get
      Return Nothing
    End Get
  End Property
  Public Sub Add(n As String)
  End Sub
End Class
Public Class Field
  Public Value As Object
End Class
Public Class Section
  Public Event Format(sender As Object, e As System.EventArgs)
  Public Controls As New System.Collections.Generic.List(Of Object)
  Public BackColor As System.Drawing.Color
  Public Sub AddBookmark(s As String)
  End Sub
End Class
Public Class ReportHeader : Inherits Section : End Class
Public Class PageHeader : Inherits Section : End Class
Public Class GroupHeader : Inherits Section : End Class
Public Class Detail : Inherits Section : End Class
Public Class GroupFooter : Inherits Section : End Class
Public Class PageFooter : Inherits Section : End Class
Public Class ReportFooter : Inherits Section : End Class
Public Enum SummaryRunning
  None
  All
End Enum
Public Class Label
  Public Text As String
  Public Visible As Boolean
  Public Left As Single
End Class
Public Class TextBox : Inherits Label
  Public SummaryRunning As SummaryRunning
End Class
Public Class Line
End Class
End Namespace
Namespace DataDynamics.ActiveReports.Document
End Namespace
