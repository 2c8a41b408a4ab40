Option Strict Off
Imports System.ComponentModel
Imports System.Drawing.Design

Public Enum BalloonTipType
    WordList = 1
    Insert = 2
    Riddle = 3
    Text = 4
End Enum
Public Enum IndexTypeEnum
    DataSourceIndex
    GroupIndex
End Enum
