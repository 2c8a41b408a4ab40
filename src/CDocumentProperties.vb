' Holds the printer, paper, orientation, printable bounds and margin settings for a document as
' plain stored values. Every property is marked Browsable(False), so a property grid bound to this
' object does not list them. The properties only store and return values; none checks or derives
' one value from another.
Option Strict On
Imports System.ComponentModel
Imports System.Drawing.Printing


Public Class CDocumentProperties
    Inherits CPropertiesBase

    Private m_strModuleName As String = "CDocumentProperties"

    ''' <summary>
    ''' The printer name and paper source start empty, and the paper starts as Letter.
    ''' </summary>
    Private _printerName As String = String.Empty
    Private _paperSource As String = String.Empty
    Private _paperName As String = "Letter"
    ''' <summary>
    ''' In the hundredths of an inch used by System.Drawing.Printing, 850 by 1100 is an 8.5 by 11
    ''' inch page.
    ''' </summary>
    Private _paperWidth As Integer = 850
    Private _paperHeight As Integer = 1100
    ''' <summary>
    ''' Setting Landscape alone does not swap the paper or bounds width and height, since they are
    ''' separate fields.
    ''' </summary>
    Private _landscape As Boolean = False
    ''' <summary>
    ''' The bounds are stored apart from the paper size and start equal to it; margins are not
    ''' subtracted from them here.
    ''' </summary>
    Private _boundsWidth As Integer = 850
    Private _boundsHeight As Integer = 1100
    ''' <summary>
    ''' All four margins start at 100, which is one inch in the same units.
    ''' </summary>
    Private _marginsLeft As Integer = 100
    Private _marginsRight As Integer = 100
    Private _marginsTop As Integer = 100
    Private _marginsBottom As Integer = 100


    <Browsable(False)> _
    Public Property PrinterName() As String
        Get
            Return _printerName
        End Get
        Set(ByVal Value As String)
            _printerName = Value
        End Set
    End Property
    <Browsable(False)> _
    Public Property PaperName() As String
        Get
            Return _paperName
        End Get
        Set(ByVal Value As String)
            _paperName = Value
        End Set
    End Property
    <Browsable(False)> _
    Public Property PaperSource() As String
        Get
            Return _paperSource
        End Get
        Set(ByVal Value As String)
            _paperSource = Value
        End Set
    End Property
    <Browsable(False)> _
    Public Property PaperWidth() As Integer
        Get
            Return _paperWidth
        End Get
        Set(ByVal Value As Integer)
            _paperWidth = Value
        End Set
    End Property
    <Browsable(False)> _
    Public Property PaperHeight() As Integer
        Get
            Return _paperHeight
        End Get
        Set(ByVal Value As Integer)
            _paperHeight = Value
        End Set
    End Property
    <Browsable(False)> _
    Public Property Landscape() As Boolean
        Get
            Return _landscape
        End Get
        Set(ByVal Value As Boolean)
            _landscape = Value
        End Set
    End Property
    <Browsable(False)> _
    Public Property BoundsWidth() As Integer
        Get
            Return _boundsWidth
        End Get
        Set(ByVal Value As Integer)
            _boundsWidth = Value
        End Set
    End Property
    <Browsable(False)> _
    Public Property BoundsHeight() As Integer
        Get
            Return _boundsHeight
        End Get
        Set(ByVal Value As Integer)
            _boundsHeight = Value
        End Set
    End Property
    <Browsable(False)> _
    Public Property MarginsLeft() As Integer
        Get
            Return _marginsLeft
        End Get
        Set(ByVal Value As Integer)
            _marginsLeft = Value
        End Set
    End Property
    <Browsable(False)> _
    Public Property MarginsRight() As Integer
        Get
            Return _marginsRight
        End Get
        Set(ByVal Value As Integer)
            _marginsRight = Value
        End Set
    End Property
    <Browsable(False)> _
    Public Property MarginsTop() As Integer
        Get
            Return _marginsTop
        End Get
        Set(ByVal Value As Integer)
            _marginsTop = Value
        End Set
    End Property
    <Browsable(False)> _
    Public Property MarginsBottom() As Integer
        Get
            Return _marginsBottom
        End Get
        Set(ByVal Value As Integer)
            _marginsBottom = Value
        End Set
    End Property
End Class
