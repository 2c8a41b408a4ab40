' A text label shape: alongside its inherited bounds it holds the text, font, colors, string
' format, grid column and row, and answer, hint and blank flags. The constructor gives every label
' the font returned by MUtilities.GetGenericFont(12). When a label is not drawn in a rectangle,
' TextChanged measures its text with the workspace's shared Graphics and resizes the label to fit.
' Setting Text does not do this by itself, so callers invoke TextChanged after changing the text
' or font.
Option Explicit On

Imports System.Drawing.Drawing2D

Public Class CLabel

  Inherits CShapeBase

  Private m_strModuleName As String = "CLabel"

  Private _strText As String = String.Empty
  Private _strAnswerText As String = String.Empty
  Private _strOriginalTextCase As String = String.Empty
  Private _objFont As System.Drawing.Font
  Private _objFontColor As Color = Color.Black
  Private _objAnswerFontColor As Color = Color.Black
  ''' <summary>
  ''' Each label gets its own StringFormat instance, so changing one label's format does not touch
  ''' another's.
  ''' </summary>
  Private _objFormat As StringFormat = New StringFormat
  ''' <summary>
  ''' Defaults to True, which makes TextChanged leave the size alone; only labels with this set to
  ''' False are sized from their text.
  ''' </summary>
  Private _blnDrawInRectangle As Boolean = True
  ''' <summary>
  ''' Holds the last measurement taken by TextChanged and stays empty until then.
  ''' </summary>
  Private _objStringSize As System.Drawing.SizeF = New SizeF()
  Private _column As Integer
  Public Property Column() As Integer
    Get
      Return (_column)
    End Get
    Set(ByVal Value As Integer)
      _column = Value
    End Set
  End Property

  Private _row As Integer
  Public Property Row() As Integer
    Get
      Return (_row)
    End Get
    Set(ByVal Value As Integer)
      _row = Value
    End Set
  End Property

  Public Property Text() As String
    Get
      Return _strText
    End Get
    Set(ByVal Value As String)
      _strText = Value
    End Set
  End Property

  ''' <summary>
  ''' Reads and writes the same field as Text, so setting either one changes what both return;
  ''' _strAnswerText is not touched.
  ''' </summary>
  Public Property AnswerText() As String
    Get
      Return _strText
    End Get
    Set(ByVal Value As String)
      _strText = Value
    End Set
  End Property

  Public Property OriginalTextCase() As String
    Get
      Return _strOriginalTextCase
    End Get
    Set(ByVal Value As String)
      _strOriginalTextCase = Value
    End Set
  End Property

  Public Property Font() As System.Drawing.Font
    Get
      Return _objFont
    End Get
    Set(ByVal Value As System.Drawing.Font)
      _objFont = Value
    End Set
  End Property

  Public Property FontColor() As Color
    Get
      Return _objFontColor
    End Get
    Set(ByVal Value As Color)
      _objFontColor = Value
    End Set
  End Property

  Public Property AnswerFontColor() As Color
    Get
      Return _objAnswerFontColor
    End Get
    Set(ByVal Value As Color)
      _objAnswerFontColor = Value
    End Set
  End Property

  Public Property Format() As StringFormat
    Get
      Return _objFormat
    End Get
    Set(ByVal Value As StringFormat)
      _objFormat = Value
    End Set
  End Property

  Public Property DrawInRectangle() As Boolean
    Get
      Return _blnDrawInRectangle
    End Get
    Set(ByVal Value As Boolean)
      _blnDrawInRectangle = Value
    End Set
  End Property

  Public Property StringSize() As SizeF
    Get
      Return _objStringSize
    End Get
    Set(ByVal Value As SizeF)
      _objStringSize = Value
    End Set
  End Property

  Private _blnAnswer As Boolean = False
  Public Property Answer() As Boolean
    Get
      Return _blnAnswer
    End Get
    Set(ByVal Value As Boolean)
      _blnAnswer = Value
    End Set
  End Property

  Private _blnHint As Boolean = False
  Public Property Hint() As Boolean
    Get
      Return _blnHint
    End Get
    Set(ByVal Value As Boolean)
      _blnHint = Value
    End Set
  End Property

  Private _intBaseIndex As Integer
  Public Property BaseIndex() As Integer
    Get
      Return _intBaseIndex
    End Get
    Set(ByVal Value As Integer)
      _intBaseIndex = Value
    End Set
  End Property

  Private _blnBlank As Boolean = False
  Public Property Blank() As Boolean
    Get
      Return _blnBlank
    End Get
    Set(ByVal Value As Boolean)
      _blnBlank = Value
    End Set
  End Property

  Private _strTypography As String = String.Empty
  Public Property Typography() As String
    Get
      Return _strTypography
    End Get
    Set(ByVal Value As String)
      _strTypography = Value
    End Set
  End Property

  Public Sub New()

    Try
      ' If this call throws, the error goes to the handler and Font stays Nothing.
      Me.Font = MUtilities.GetGenericFont(12)
    Catch exc As Exception
      MExceptionHandler.HandleException(Me.m_strModuleName, exc)
    End Try

  End Sub

  Public Sub TextChanged()

    Try
      If Not DrawInRectangle Then
        ' Text of one character or none keeps the current size and StringSize.
        If Text.Length > 1 Then
          Dim GraphicsEngine As System.Drawing.Graphics = MStart.Workspace.Graphics
          StringSize = GraphicsEngine.MeasureString(Text, Font)
          ' Width gets 20% padding over the measured text, so a measured width of 50 gives 60;
          ' height uses the measured height unchanged.
          Width = CType(StringSize.Width + (StringSize.Width * 0.2), Single)
          Height = CType(StringSize.Height, Single)
        End If
      End If
    Catch exc As Exception
      MExceptionHandler.HandleException(Me.m_strModuleName, exc)
    End Try

  End Sub

End Class
