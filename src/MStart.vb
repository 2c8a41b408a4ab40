Option Strict Off
Imports System.ComponentModel
Imports System.Drawing.Design

Public Module MStart
    <STAThread()> Public Sub Main()
    End Sub
    Public Splash As System.Windows.Forms.Form
    Friend Workspace As FWorkspace
End Module
