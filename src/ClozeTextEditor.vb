Option Strict Off
Imports System.ComponentModel
Imports System.Drawing.Design

Public Class ClozeTextEditor
    Inherits UITypeEditor
End Class
