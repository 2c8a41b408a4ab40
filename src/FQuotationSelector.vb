Option Strict Off
Imports System.ComponentModel
Imports System.Drawing.Design

Public Class FQuotationSelector
    Inherits System.Windows.Forms.Form
    Public LabelSelection As New System.Windows.Forms.Label
End Class
