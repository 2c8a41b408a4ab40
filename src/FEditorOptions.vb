Option Strict Off
Imports System.ComponentModel
Imports System.Drawing.Design

Public Class FEditorOptions
    Inherits System.Windows.Forms.Form
End Class
