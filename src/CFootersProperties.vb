Option Strict Off
Imports System.ComponentModel
Imports System.Drawing.Design

Public Class CFootersProperties
    Inherits CPropertiesBase
    Public Property FirstPageFooter As New CFooterFirstPageProperties
    Public Property SubPageFooter As New CFooterSubPageProperties
End Class
