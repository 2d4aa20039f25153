' PLACEHOLDER (issue 6 fills it)
Public Class mFrmRptPrint
    Inherits System.Windows.Forms.Form
End Class
