Option Strict Off

''' <summary>
''' The pop tip slots FPopTips maps to AppSettings.PopTips.PopTip1 to PopTip4. The word list
''' editor uses 1 and the quotation editor 3.
''' </summary>
Public Enum BalloonTipType
    WordList = 1
    Insert = 2
    Riddle = 3
    Text = 4
End Enum

''' <summary>
''' What the row selector of an editor grid shows: the row's position in the data source
''' (plus 1), or its position within its group.
''' </summary>
Public Enum IndexTypeEnum
    DataSourceIndex
    GroupIndex
End Enum
