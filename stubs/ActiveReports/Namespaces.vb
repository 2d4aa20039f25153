' Stand-in for the GrapeCity ActiveReports report library (not served here): placeholder, filled in by the report work.
Namespace GrapeCity.ActiveReports
    Friend Module ReportPlaceholder
    End Module
End Namespace
Namespace GrapeCity.ActiveReports.Document
    Friend Module DocumentPlaceholder
    End Module
End Namespace
Namespace GrapeCity.ActiveReports.Document.Section
    Friend Module SectionPlaceholder
    End Module
End Namespace
Namespace GrapeCity.ActiveReports.Export.Pdf
    Friend Module PdfPlaceholder
    End Module
End Namespace
Namespace GrapeCity.ActiveReports.Viewer.Win
    Friend Module ViewerPlaceholder
    End Module
End Namespace
Namespace GrapeCity.ActiveReports.SectionReportModel
    Friend Module ModelPlaceholder
    End Module
End Namespace
