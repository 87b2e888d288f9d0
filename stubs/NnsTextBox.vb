' Stand-in for the maker's text box control NnsTextBox.NnsTextBox (not available): a plain text box.
Namespace NnsTextBox
    Public Class NnsTextBox
        Inherits TextBox
    End Class
End Namespace
