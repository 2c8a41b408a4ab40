Option Strict On
Option Explicit On
Imports System
Imports System.Collections
Namespace Global
Public Class PrintAdjust
    Public Shared Sub FixPrinterSettings(ByVal settings As System.Drawing.Printing.PrinterSettings)
    End Sub
End Class
End Namespace
