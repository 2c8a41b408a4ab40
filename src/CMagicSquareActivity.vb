Option Strict Off
Imports System.ComponentModel
Imports System.Drawing.Design

Public Class CMagicSquareActivity
    Inherits CWordListActivity
End Class
