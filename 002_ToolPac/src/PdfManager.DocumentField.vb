' Gives the form a PDF document field whose raised events Handles clauses can catch.
Imports O2S.Components.PDFView4NET

Partial Class PdfManager
    Inherits System.Windows.Forms.Form

    Private WithEvents VueDoc As PDFDocument
End Class
