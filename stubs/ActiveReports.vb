' Stand-in for the report engine DataDynamics.ActiveReports (its own issue).
Namespace DataDynamics.ActiveReports
    Public Enum SummaryRunning
        None
        Group
        All
    End Enum

    Public Class ARControl
        Public Name As String
        Public Text As String = ""
        Public Visible As Boolean = True
        Public Left As Single
        Public SummaryRunning As SummaryRunning
    End Class
    Public Class Label
        Inherits ARControl
    End Class
    Public Class TextBox
        Inherits ARControl
    End Class
    Public Class Line
        Inherits ARControl
    End Class

    Public Class Section
        Public Name As String
        Public Visible As Boolean = True
        Public BackColor As Color
        Public Controls As New List(Of ARControl)
        Public Event Format(ByVal sender As Object, ByVal e As EventArgs)
        Public Sub AddBookmark(ByVal strText As String)
        End Sub
    End Class
    Public Class ReportHeader
        Inherits Section
    End Class
    Public Class PageHeader
        Inherits Section
    End Class
    Public Class GroupHeader
        Inherits Section
    End Class
    Public Class Detail
        Inherits Section
    End Class
    Public Class GroupFooter
        Inherits Section
    End Class
    Public Class PageFooter
        Inherits Section
    End Class
    Public Class ReportFooter
        Inherits Section
    End Class

    Public Class Field
        Public Value As Object
    End Class
    Public Class FieldCollection
        Private ReadOnly mdic As New Dictionary(Of String, Field)
        Public Sub Add(ByVal strName As String)
            mdic(strName) = New Field
        End Sub
        Default Public ReadOnly Property Item(ByVal strName As String) As Field
            Get
                Return mdic(strName)
            End Get
        End Property
    End Class

    Public Class ActiveReport
        Public Class FetchEventArgs
            Inherits EventArgs
            Public EOF As Boolean
        End Class
        Public Event DataInitialize(ByVal sender As Object, ByVal e As EventArgs)
        Public Event FetchData(ByVal sender As Object, ByVal eArgs As FetchEventArgs)
        Public ReadOnly Fields As New FieldCollection
        Public ReadOnly Sections As New Dictionary(Of String, Section)
        Public Sub LoadLayout(ByVal typ As Type, ByVal strResource As String)
        End Sub
    End Class
End Namespace

Namespace DataDynamics.ActiveReports.Document
    Public Class Document
    End Class
End Namespace
