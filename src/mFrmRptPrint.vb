''' <summary>The report's print form (its own issue).</summary>
Public Class mFrmRptPrint
    Inherits Form
End Class
