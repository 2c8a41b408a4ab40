Option Strict Off
Imports System.ComponentModel
Imports System.Drawing.Design

Public Class CMiscActivity
    Inherits CActivity
    Public Display As New UActivityUIM
End Class
