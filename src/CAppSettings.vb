Option Strict Off

''' <summary>
''' The program's settings, kept in appsettings.xml in the application data folder through
''' XmlSerializer (FWorkspace.GetAppSettings / SaveAppSettings). Every default is set here, because
''' a missing or unreadable file is replaced by New CAppSettings, and the serializer fills in only
''' what the file holds.
''' </summary>
<Serializable()> Public Class CAppSettings

    ''' <summary>
    ''' The sample quotations and riddles shipped with the program, which FWorkspace copies into the
    ''' riddles folder on the first run.
    ''' </summary>
    Private Const DEFAULT_RIDDLES_FILE As String = "Riddles and Sayings.vqr"
    Private Const DEFAULT_ALPHABET As String = "abcdefghijklmnopqrstuvwxyz"

    Public Sub New()
        ' The same folders FWorkspace.SetupMyDocFolders creates, written the same way.
        Dim strCompanyFolder As String = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments) & "\Brightleaf Learning"
        WorksheetsFolder = strCompanyFolder & "\Worksheets"
        WordListsFolder = strCompanyFolder & "\Word Lists"
        TextFilesFolder = strCompanyFolder & "\Text Files"
        SentenceCollectionsFolder = strCompanyFolder & "\Sentence Collections"
        RiddlesFolder = strCompanyFolder & "\Quotations and Riddles"
        RiddlesFile = RiddlesFolder & "\" & DEFAULT_RIDDLES_FILE
        ClipartFolder = Environment.GetFolderPath(Environment.SpecialFolder.MyPictures)

        DefaultInterfaceFont = MUtilities.GetFullStyleSansSerifFont
        DefaultWorksheetFont = MUtilities.GetFullStyleSansSerifFont
    End Sub

    ''' <summary>Screen zoom of the worksheet pages, 0.3 to 1.0 (0.7 shows as "70%").</summary>
    Public Property Zoom As Single = 0.7F
    Public Property StartPage As Boolean = True
    Public Property LargeToolbarIcons As Boolean = True
    ''' <summary>The designer width of the main window's worksheet-type pane.</summary>
    Public Property LeftPaneWidth As Integer = 183
    ''' <summary>The designer width of the worksheet side panels' options pane.</summary>
    Public Property RightPaneWidth As Integer = 344
    ''' <summary>"Version M.m.b" of the program that wrote the file; "" before the first save.</summary>
    Public Property CurrentVersion As String = String.Empty

    ''' <summary>Family names; FWorkspace.CheckDefaultFonts swaps one that lacks a style.</summary>
    Public Property DefaultInterfaceFont As String
    Public Property DefaultWorksheetFont As String

    Public Property WorksheetsFolder As String
    Public Property WordListsFolder As String
    Public Property TextFilesFolder As String
    Public Property SentenceCollectionsFolder As String
    Public Property RiddlesFolder As String
    ''' <summary>The quotations and riddles file new worksheets take a random quotation from.</summary>
    Public Property RiddlesFile As String
    Public Property ClipartFolder As String

    ''' <summary>At least 12 letters: lettered lists take the first 12.</summary>
    Public Property Alphabet As String = DEFAULT_ALPHABET
    Public Property AlphabetName As String = "English"
    Public Property CustomAlphabet As String = String.Empty
    Public Property LangScript As String = DEFAULT_ALPHABET
    Public Property LangScriptName As String = "English"
    Public Property CustomScript As String = String.Empty

    ''' <summary>Words to keep out of generated puzzles, each stored through SimpleCrypt.</summary>
    Public Property BadWordList As New CWordList
    ''' <summary>The spell-check dictionary label FSpellCheck lists for us-english.dict.</summary>
    Public Property Dictionary As String = "English (U.S.)"
    ''' <summary>Field separator for importing delimited text into a word list.</summary>
    Public Property Delimiter As String = ","
    ''' <summary>Shortest word the Magic Text Distiller keeps (3 drops "a", "to", "is").</summary>
    Public Property MagicDistillerMinChars As Integer = 3

    Public Property WordListEditorAutoSpell As Boolean = False
    Public Property WordListEditorAutoDict As Boolean = False
    Public Property SentenceEditorAutoSpell As Boolean = False
    Public Property RiddleEditorAutoSpell As Boolean = False
    ''' <summary>
    ''' Editor window sizes; the editors apply them on load, so they start as the designer size
    ''' (client area 592 x 366) with its frame.
    ''' </summary>
    Public Property EditorSize As New CSize With {.Width = 600, .Height = 400}
    Public Property SentenceEditorSize As New CSize With {.Width = 600, .Height = 400}
    Public Property RiddleEditorSize As New CSize With {.Width = 600, .Height = 400}

    Public Property MainWindow As New CMainWindowSettings
    Public Property Treeview As New CTreeviewSettings
    Public Property PopTips As New CPopTipsSettings
    Public Property PrinterSettings As New CAppPrinterSettings

End Class

''' <summary>
''' Printer choices kept between print jobs.
''' </summary>
<Serializable()> Public Class CAppPrinterSettings
    ''' <summary>"" uses the default printer (FWorkspace.CheckPrinterSettings fills it in).</summary>
    Public Property PrinterName As String = String.Empty
    Public Property PaperName As String = String.Empty
    ''' <summary>When set, the print dialog starts with the copy counts and collate choice below.</summary>
    Public Property SaveCopySettings As Boolean = False
    Public Property PrintWorksheets As Integer = 1
    Public Property PrintAnswerKeys As Integer = 1
    Public Property Collate As Boolean = True
End Class

''' <summary>
''' The main window's state, size and position. Size and position are restored only for a Normal
''' state; the first run opens maximized at the designer size.
''' </summary>
<Serializable()> Public Class CMainWindowSettings
    Public Property WindowState As Integer = CInt(FormWindowState.Maximized)
    Public Property Left As Integer = 0
    Public Property Top As Integer = 0
    Public Property Width As Integer = 1300
    Public Property Height As Integer = 1000
End Class

''' <summary>
''' Whether each folder of the worksheet-type tree is expanded: Word List, Text, Sentence,
''' Miscellaneous.
''' </summary>
<Serializable()> Public Class CTreeviewSettings
    Public Property Folder1IsExpanded As Boolean = True
    Public Property Folder2IsExpanded As Boolean = True
    Public Property Folder3IsExpanded As Boolean = True
    Public Property Folder4IsExpanded As Boolean = True
End Class

''' <summary>
''' Whether each pop tip is still shown; a tip turned off by the user stays off until the tips
''' are reset in the options.
''' </summary>
<Serializable()> Public Class CPopTipsSettings
    Public Property PopTip1 As Boolean = True
    Public Property PopTip2 As Boolean = True
    Public Property PopTip3 As Boolean = True
    Public Property PopTip4 As Boolean = True
End Class
