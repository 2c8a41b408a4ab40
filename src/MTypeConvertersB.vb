Option Strict Off
Imports System.ComponentModel
Imports System.Drawing.Design

Public Class AlphabeticalOrderConverter
    Inherits StringConverter
End Class
Public Class ClozeLineLengthConverter
    Inherits StringConverter
End Class
Public Class ColumnsConverter
    Inherits StringConverter
End Class
Public Class DecoderTypeConverter
    Inherits StringConverter
End Class
Public Class HiddenLettersConverter
    Inherits StringConverter
End Class
Public Class JumbleTypeConverter
    Inherits StringConverter
End Class
Public Class LineSpacingConverter
    Inherits StringConverter
End Class
Public Class LineStyleConverter
    Inherits StringConverter
End Class
Public Class MagicSquareSizeConverter
    Inherits StringConverter
End Class
Public Class NumberOfLinesConverter
    Inherits StringConverter
End Class
Public Class SolutionTypeConverter
    Inherits StringConverter
End Class
Public Class SpiralDirectionConverter
    Inherits StringConverter
End Class
Public Class SquareSizeConverter
    Inherits StringConverter
End Class
Public Class WordSpaceConverter
    Inherits StringConverter
End Class
