Option Strict On
Option Explicit On
Imports System
Imports System.Drawing.Printing

' Stand-in for PrintAdjust, which puts printer settings right before page setup, printing and
' print preview.

Namespace Global
''' <summary>
''' Corrects printer settings that the print dialogs would reject.
''' </summary>
Public Class PrintAdjust
    ''' <summary>
    ''' A printer that is not (or no longer) valid is replaced by the default printer, and a copy
    ''' count outside what the printer allows is brought back into range. A paper the driver lists
    ''' under a standard name (A4, A3, ...) but as custom paper, because its size in hundredths of
    ''' an inch is rounded differently, gets the kind its name stands for, so the page setup does
    ''' not take it for custom paper.
    ''' </summary>
    Public Shared Sub FixPrinterSettings(ByVal settings As PrinterSettings)
        If settings Is Nothing Then Exit Sub
        If Not settings.IsValid Then
            Dim strDefault As String = New PrinterSettings().PrinterName
            If Not String.IsNullOrEmpty(strDefault) Then settings.PrinterName = strDefault
        End If
        If settings.Copies < 1 Then settings.Copies = 1
        If Not settings.IsValid Then Exit Sub
        If settings.MaximumCopies > 0 AndAlso settings.Copies > settings.MaximumCopies Then
            settings.Copies = CShort(settings.MaximumCopies)
        End If
        For Each objSize As PaperSize In settings.PaperSizes
            If objSize.Kind = PaperKind.Custom AndAlso [Enum].IsDefined(GetType(PaperKind), objSize.PaperName) Then
                objSize.RawKind = CInt([Enum].Parse(GetType(PaperKind), objSize.PaperName))
            End If
        Next
    End Sub
End Class
End Namespace
