Option Strict Off
Imports System.ComponentModel
Imports System.Drawing.Design

<Serializable()> Public Class CAppSettings
    Public Property Alphabet As String
    Public Property AlphabetName As String
    Public Property BadWordList As New CWordList
    Public Property ClipartFolder As String
    Public Property CurrentVersion As String
    Public Property CustomAlphabet As String
    Public Property CustomScript As String
    Public Property DefaultInterfaceFont As String
    Public Property DefaultWorksheetFont As String
    Public Property Delimiter As String
    Public Property Dictionary As String
    Public Property EditorSize As New CSize
    Public Property LangScript As String
    Public Property LangScriptName As String
    Public Property LargeToolbarIcons As Boolean
    Public Property LeftPaneWidth As Integer
    Public Property MagicDistillerMinChars As Integer
    Public Property MainWindow As New CMainWindowSettings
    Public Property PopTips As New CPopTipsSettings
    Public Property PrinterSettings As New CAppPrinterSettings
    Public Property RiddleEditorAutoSpell As Boolean
    Public Property RiddleEditorSize As New CSize
    Public Property RiddlesFile As String
    Public Property RiddlesFolder As String
    Public Property RightPaneWidth As Integer
    Public Property SentenceCollectionsFolder As String
    Public Property SentenceEditorAutoSpell As Boolean
    Public Property SentenceEditorSize As New CSize
    Public Property StartPage As Boolean
    Public Property TextFilesFolder As String
    Public Property Treeview As New CTreeviewSettings
    Public Property WordListEditorAutoDict As Boolean
    Public Property WordListEditorAutoSpell As Boolean
    Public Property WordListsFolder As String
    Public Property WorksheetsFolder As String
    Public Property Zoom As Single
End Class
<Serializable()> Public Class CAppPrinterSettings
    Public Property Collate As Boolean
    Public Property PaperName As String
    Public Property PrintAnswerKeys As Integer
    Public Property PrinterName As String
    Public Property PrintWorksheets As Integer
    Public Property SaveCopySettings As Boolean
End Class
<Serializable()> Public Class CMainWindowSettings
    Public Property Height As Integer
    Public Property Left As Integer
    Public Property Top As Integer
    Public Property Width As Integer
    Public Property WindowState As Integer
End Class
<Serializable()> Public Class CPopTipsSettings
    Public Property PopTip1 As Boolean
    Public Property PopTip2 As Boolean
    Public Property PopTip3 As Boolean
    Public Property PopTip4 As Boolean
End Class
<Serializable()> Public Class CTreeviewSettings
    Public Property Folder1IsExpanded As Boolean
    Public Property Folder2IsExpanded As Boolean
    Public Property Folder3IsExpanded As Boolean
    Public Property Folder4IsExpanded As Boolean
End Class
