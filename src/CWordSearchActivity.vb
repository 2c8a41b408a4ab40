' Builds, lays out, saves, reloads and draws a word search worksheet. Generate creates
' WordSearchTable and its letter area MyGrid, and can cut a shape out of the grid. It then turns
' MyGrid into eight direction lines in GridOverlay, places the words along those lines with answer
' capsules, and fills the other cells with random characters. GenerateFromFile builds the same
' structure but restores letters, blanks and capsules from the saved XML instead. Both then format
' and position the grid, clues and word bank, and Draw paints them. Property group events wired in
' Sub New call back for refresh or regeneration, and LoadingProperties mutes square-size handling
' while values are being loaded.
Imports System.Runtime.Serialization.Formatters.Soap
Imports PropGridX
Imports System.Xml
Imports System.Xml.XPath
Imports System.Drawing.Printing


''' <summary>
''' The property grid is given Me as its SelectedObject in Sub New. The seven grouped properties
''' declared below are therefore the settings the user edits, and SaveSpecificProperties writes them
''' to file by reflection together with every other public property.
''' </summary>
<System.ComponentModel.TypeConverter(GetType(PropGridX.PropertiesDeluxeTypeConverter))> _
Public Class CWordSearchActivity
    Inherits ZallaLor.VocabularyWF3.CWordListActivity

    ''' <summary>
    ''' Shared by every instance in the process. It goes up once per construction and never comes
    ''' down. Initiate and InitiateFromWizard append it to the title, so the third activity
    ''' constructed is titled "Word Search 3" even if the first two were closed.
    ''' </summary>
    Private Shared ActivityCount As Integer = 0
    ''' <summary>
    ''' Passed with every caught exception to MExceptionHandler.HandleException, so that reports
    ''' show which class raised them.
    ''' </summary>
    Private m_strModuleName As String = "CWordSearchActivity"
    Public WordSearchArea As CTable = New CTable
    ''' <summary>
    ''' Built by AddClues from PlacedWordList and drawn on every page by Draw. Its Visible flag also
    ''' tells AddWordBank whether to stack the word bank under the clues or directly under the grid.
    ''' </summary>
    Public MyClues As CClues = New CClues
    ''' <summary>
    ''' Measured and built by AddWordBank, which may put it on a page of its own. Draw paints it on
    ''' every page that holds part of it.
    ''' </summary>
    Public MyWordBank As CWordBank = New CWordBank
    ''' <summary>
    ''' The full table that is drawn and saved. With coordinates on it has GridRows + 1 rows and
    ''' GridColumns + 1 columns: column 0 holds row letters and the last row holds column numbers.
    ''' Capsules store positions in this table as CellStart and CellEnd, and labels carry them as
    ''' BaseIndex. The saved ActivityData is numbered by the same positions.
    ''' </summary>
    Public WordSearchTable As CTable = New CTable
    Public BadWordList As CWordList = New CWordList
    ''' <summary>
    ''' The letter area only: the WordSearchTable cells without the coordinate column and row,
    ''' collected by index in CreateActivityElements. GridShapes, SetGridOverlay and the random fill
    ''' in GenerateActivityData work on these cells and never on coordinate cells.
    ''' </summary>
    Public MyGrid As CTable = New CTable
    ''' <summary>
    ''' Eight columns, indexed by direction number 0 to 7. These are the same numbers
    ''' GenerateActivityData draws from the direction settings and stores in each capsule's
    ''' Direction. Each column's rows are the straight lines of MyGrid labels read in that
    ''' direction. SetGridOverlay rebuilds them, and word placement and BadWordCheck read them.
    ''' </summary>
    Public GridOverlay As CTable = New CTable

    Public Structure Capsule
        Dim Line1Start As PointF
        Dim Line1End As PointF
    End Structure

    Public DrawCapsule As Capsule

    ''' <summary>
    ''' Each property group is created together with the object, so every group exists before Sub
    ''' New attaches its event handlers.
    ''' </summary>
    Private _general As New CWordSearchProperties
    <PropertyOrder(0), DisplayName("General")> Public Property [General]() As CWordSearchProperties
        Get
            Return _general
        End Get
        Set(ByVal Value As CWordSearchProperties)
            ' A setter only swaps the reference. An object assigned here later receives none of
            ' the handlers Sub New attached, so its refresh and generate events reach nothing in
            ' this class.
            _general = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns _searchDirections, which is declared further down. Field initialisers all run before
    ''' the constructor body, so the field is already set when Sub New wires its DocumentGenerate
    ''' event.
    ''' </summary>
    <PropertyOrder(1), DisplayName("Search Directions")> Public Property [SearchDirections]() As CSearchDirectionProperties
        Get
            Return _searchDirections
        End Get
        Set(ByVal Value As CSearchDirectionProperties)
            _searchDirections = Value
        End Set
    End Property

    Private _grid As New CGridProperties
    ''' <summary>
    ''' Grid holds the row and column counts, square size, shape and the nested GridLines group. Its
    ''' ChangeSquareSize event drives the ChangeSquareSize method below, which rewrites both fonts
    ''' and then regenerates.
    ''' </summary>
    <PropertyOrder(2), DisplayName("Grid")> Public Property [Grid]() As CGridProperties
        Get
            Return _grid
        End Get
        Set(ByVal Value As CGridProperties)
            _grid = Value
        End Set
    End Property

    Private _coordinates As New CCoordinatesProperties
    Private _searchDirections As New CSearchDirectionProperties
    ''' <summary>
    ''' CoordinatesVisible set exactly to "Yes" adds the letter column and number row in
    ''' CreateActivityElements, GridShapes, ActivityLayout and GetFormattingProperties. Any other
    ''' text leaves them out.
    ''' </summary>
    <PropertyOrder(3), DisplayName("Coordinates")> _
    Public Property Coordinates() As CCoordinatesProperties
        Get
            Return _coordinates
        End Get
        Set(ByVal Value As CCoordinatesProperties)
            _coordinates = Value
        End Set
    End Property

    Private _badWordChecker As New CBadWordCheckProperties
    ''' <summary>
    ''' Its BadWordCheck value "No" makes BadWordCheck return at once. Any other value runs the scan
    ''' after each generation or file load.
    ''' </summary>
    <PropertyOrder(4), DisplayName("Bad Word Checker")> _
    Public Property [BadWordChecker]() As CBadWordCheckProperties
        Get
            Return _badWordChecker
        End Get
        Set(ByVal Value As CBadWordCheckProperties)
            _badWordChecker = Value
        End Set
    End Property

    Private _clues As New CCluesPropertiesA
    ''' <summary>
    ''' CluesVisible set to "Yes" makes ActivityLayout build the clue block through AddClues;
    ''' otherwise MyClues is marked hidden.
    ''' </summary>
    <PropertyOrder(5), DisplayName("Clues")> Public Property [Clues]() As CCluesPropertiesA
        Get
            Return _clues
        End Get
        Set(ByVal Value As CCluesPropertiesA)
            _clues = Value
        End Set
    End Property

    Private _wordbank As New CWordBankPropertiesA
    ''' <summary>
    ''' WordBankVisible and the nested WBBorder settings feed AddWordBank. The nested border object
    ''' is a separate event source and has its own handlers wired in Sub New.
    ''' </summary>
    <PropertyOrder(6), DisplayName("Word Bank")> Public Property [WordBank]() As CWordBankPropertiesA
        Get
            Return _wordbank
        End Get
        Set(ByVal Value As CWordBankPropertiesA)
            _wordbank = Value
        End Set
    End Property

    ' _____________________________________________________________________________________________
    ' Sub New()
    ' _____________________________________________________________________________________________
    Public Sub New()

        ' Runs after all field initialisers, so every property group and table used below already
        ' exists.
        Try

            ' Counted before anything that can fail, so a construction that later reports an error
            ' still advances the title number.
            ActivityCount = ActivityCount + 1

            ' Set the name of the activity
            ' __________________________________________________________________________________________
            ActivityName = "Word Search"

            ' Show the properties
            ' __________________________________________________________________________________________
            Display.PropertyGrid.SelectedObject = Me

            ' Wire events to synchronize Properties and Document
            ' __________________________________________________________________________________________
            AddHandler Me.General.DocumentRefresh, AddressOf DocumentRefresh
            ' DocumentRefresh and DocumentGenerate from every group go to the same two handlers.
            ' The nested GridLines and WBBorder objects are separate event sources and must each
            ' be subscribed here.
            AddHandler Me.General.DocumentGenerate, AddressOf DocumentGenerate
            AddHandler Me.Grid.DocumentRefresh, AddressOf DocumentRefresh
            AddHandler Me.Grid.DocumentGenerate, AddressOf DocumentGenerate
            ' Only the Grid group raises ChangeSquareSize. Its handler resizes the activity and
            ' coordinate fonts and then runs a full Generate.
            AddHandler Me.Grid.ChangeSquareSize, AddressOf ChangeSquareSize
            AddHandler Me.Grid.GridLines.DocumentRefresh, AddressOf DocumentRefresh
            AddHandler Me.Grid.GridLines.DocumentGenerate, AddressOf DocumentGenerate
            AddHandler Me.Coordinates.DocumentRefresh, AddressOf DocumentRefresh
            AddHandler Me.Coordinates.DocumentGenerate, AddressOf DocumentGenerate
            ' SearchDirections wires only DocumentGenerate. Its flags are read only when words are
            ' placed and when the enabled directions are counted, both of which happen during
            ' generation.
            AddHandler Me.SearchDirections.DocumentGenerate, AddressOf DocumentGenerate
            AddHandler Me.Clues.DocumentGenerate, AddressOf DocumentGenerate
            AddHandler Me.Clues.DocumentRefresh, AddressOf DocumentRefresh
            AddHandler Me.WordBank.DocumentRefresh, AddressOf DocumentRefresh
            AddHandler Me.WordBank.DocumentGenerate, AddressOf DocumentGenerate
            AddHandler Me.WordBank.WBBorder.DocumentRefresh, AddressOf DocumentRefresh
            AddHandler Me.WordBank.WBBorder.DocumentGenerate, AddressOf DocumentGenerate
            ' The bad word group raises its own CheckBadWords event instead of a refresh or
            ' generate event.
            AddHandler BadWordChecker.CheckBadWords, AddressOf CheckBadWords

        Catch ex As Exception
            ' A failure while wiring is reported and swallowed. The object is still returned, with
            ' whatever handlers were attached before the failure.
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try

    End Sub

    ' _____________________________________________________________________________________________
    ' Initiate()
    ' _____________________________________________________________________________________________
    Public Overrides Sub Initiate()

        ' Path for a new activity. LoadActivitySettings is passed True here, so the defaults file
        ' supplies property values only and its word list is not read.
        Try

            ' ActivityName was set to "Word Search" in Sub New, so the defaults file is "word
            ' search.xml" in the application data folder. InitiateFromWizard and GetActivityData
            ' build the same path.
            Dim strFilePath As String = String.Empty

            ' Get the path to the root directory that contains the activity settings file
            ' __________________________________________________________________________________________
            strFilePath = MStart.Workspace.ApplicationDataFolder + "\" + ActivityName.ToLower + ".xml"

            ' Set the activity title
            ' __________________________________________________________________________________________
            ActivityTitle = ActivityName + " " + ActivityCount.ToString

            ' Set Properites to activity default 
            ' __________________________________________________________________________________________
            If System.IO.File.Exists(strFilePath) Then LoadActivitySettings(strFilePath, True)

            ' Files to generate activity
            ' --------------------------------------------------------------------------------------
            GetNewQuotation()

            ' Get the print settings
            ' --------------------------------------------------------------------------------------
            GetPrintSettings()

            ' Show the word lists
            ShowWordLists()

        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try

    End Sub

    ' _____________________________________________________________________________________________
    ' Initiate()
    ' _____________________________________________________________________________________________
    Public Overrides Sub Initiate(ByVal strFilePath As String)

        ' Opens a saved activity. ActivityFilePath is set first because GetActivityData, called
        ' later from GenerateFromFile, reads cells and capsules from that path rather than from
        ' the defaults file. Passing False also loads the saved word list and its file path.
        Try

            ' Set the activity file path
            ' __________________________________________________________________________________________
            ActivityFilePath = strFilePath

            ' Set the file name
            ' --------------------------------------------------------------------------------------
            ActivityTitle = System.IO.Path.GetFileName(strFilePath)

            ' Set the properties to the EXISTING document
            ' __________________________________________________________________________________________
            LoadActivitySettings(strFilePath, False)

            ' Get the print settings
            ' --------------------------------------------------------------------------------------
            GetPrintSettings()

            ' Show the word lists
            ' __________________________________________________________________________________________
            ShowWordLists()

            ' Show the first list
            ' __________________________________________________________________________________________
            ShowWordList()

        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try

    End Sub

    ' _____________________________________________________________________________________________
    ' InitiateFromWizard()
    ' _____________________________________________________________________________________________
    Public Overrides Sub InitiateFromWizard(ByVal [struct] As ZallaLor.VocabularyWF3.MyStructures.WizardOptions)

        ' Unlike Initiate(), this passes False, so a word list stored in the defaults file is
        ' loaded along with its settings before the wizard's title is applied.
        Try

            Dim strFilePath As String = String.Empty

            ' Get the path to the root directory that contains the activity settings file
            ' __________________________________________________________________________________________
            strFilePath = MStart.Workspace.ApplicationDataFolder + "\" + ActivityName.ToLower + ".xml"

            ' Set Properites to activity default 
            ' __________________________________________________________________________________________
            If System.IO.File.Exists(strFilePath) Then LoadActivitySettings(strFilePath, False)

            ' Set the activity title
            ' __________________________________________________________________________________________
            ActivityTitle = ActivityName + " " + ActivityCount.ToString

            ' Load worksheet properties
            ' __________________________________________________________________________________________
            LoadingProperties = True
            ' LoadingProperties is raised around the title assignment. Handlers in this class that
            ' test it, such as ChangeSquareSize, exit early while it is True.
            Headers.FirstPageHeader.Title.TitleText = [struct].WorksheetTitle
            ' Must be lowered again, or later square-size changes would be ignored.
            LoadingProperties = False

            ' Files to generate activity
            ' --------------------------------------------------------------------------------------
            GetNewQuotation()

            ' Get the print settings
            ' --------------------------------------------------------------------------------------
            GetPrintSettings()

            ' Show the word lists
            ShowWordLists()

        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try

    End Sub

    ' _____________________________________________________________________________________________
    ' SelectDataFile
    ' _____________________________________________________________________________________________
    Public Overrides Sub SelectDataFile(ByVal name As String)

        ' Let the display side handle it;
        ' __________________________________________________________________________________________
        Display.SelectDataFile(name)

    End Sub

    ' _____________________________________________________________________________________________
    ' GenerateNew()
    ' _____________________________________________________________________________________________
    Public Overrides Sub GenerateNew()

        ' Produces an empty page only. No grid elements, letters or capsules are created here;
        ' Generate does that.
        Try
            ' The wait cursor is reset to Default in Finally, so an exception does not leave it
            ' showing.
            Cursor.Current = Cursors.WaitCursor

            ' Adding a new page here!
            ' __________________________________________________________________________________________
            AddNewPage()

            ' Show the properties
            PropertyGridLayout(Display.PropertyGrid)

            ' Zoom is taken from the application settings before DrawPage, so the first paint uses
            ' it.
            Zoom = MStart.Workspace.AppSettings.Zoom

            ' Draw
            ' __________________________________________________________________________________________
            DrawPage()

            ' Update the menu on the main window
            ' __________________________________________________________________________________________
            MStart.Workspace.MenuUpdate()

        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        Finally
            Cursor.Current = Cursors.Default
        End Try

    End Sub

    ' _____________________________________________________________________________________________
    ' GenerateFromFile()
    ' _____________________________________________________________________________________________
    Public Overrides Sub GenerateFromFile()

        ' Rebuilds a saved puzzle. The same structure as in Generate is created, but letters,
        ' blank flags and capsules are read back by GetActivityData instead of being placed at
        ' random. GridShapes is not run because the blank flags come from the file.
        Try

            Cursor.Current = Cursors.WaitCursor
            Cursor.Show()

            ' Set up the progress bar
            ' __________________________________________________________________________________________
            MStart.Workspace.MyProgressBar.Minimum = 1
            ' Uses the same 1 to 117 scale as Generate, but this path adds only nine steps.
            ' Counting from 1: two before the word list test, five inside it and two around
            ' DrawPage bring the bar to 10 before the final jump to 117.
            MStart.Workspace.MyProgressBar.Maximum = 117
            MStart.Workspace.MyProgressBar.Value = 1

            ' Setting up properties
            ' __________________________________________________________________________________________
            PropertyGridLayout(Display.PropertyGrid)

            ' Adding a new page here!
            ' __________________________________________________________________________________________
            AddNewPage()

            ' ** ----------------------------------------------------------------------------------
            ' ** PROGRESS BAR [14]
            ' ** ----------------------------------------------------------------------------------
            IncrementProgressBar(1)

            ' Set zoom level
            ' __________________________________________________________________________________________
            Zoom = MStart.Workspace.AppSettings.Zoom

            ' ** ----------------------------------------------------------------------------------
            ' ** PROGRESS BAR [28]
            ' ** ----------------------------------------------------------------------------------
            IncrementProgressBar(1)

            ' Get the working word list
            ' --------------------------------------------------------------------------------------
            GetWorkingWordList()

            ' With an empty working list or no search direction switched on, nothing is rebuilt
            ' and the page is drawn as it stands. The unplaced-word and bad-word reports still run
            ' afterwards.
            If WorkingWordList.Count > 0 Then

                ' Get the search directional setting
                ' __________________________________________________________________________________________
                If GetSearchDirection() > 0 Then

                    ' ** ----------------------------------------------------------------------------------
                    ' ** PROGRESS BAR [42]
                    ' ** ----------------------------------------------------------------------------------
                    IncrementProgressBar(1)

                    ' Layout the sheet
                    ' __________________________________________________________________________________________
                    CreateActivityElements()

                    ' ** ----------------------------------------------------------------------------------
                    ' ** PROGRESS BAR [56]
                    ' ** ----------------------------------------------------------------------------------
                    IncrementProgressBar(1)


                    ' Get the data from the file
                    ' __________________________________________________________________________________________
                    GetActivityData()

                    ' The overlay is built from the MyGrid that CreateActivityElements just made.
                    SetGridOverlay()

                    ' ** ----------------------------------------------------------------------------------
                    ' ** PROGRESS BAR [70]
                    ' ** ----------------------------------------------------------------------------------
                    IncrementProgressBar(1)

                    ' Load the placed word list
                    ' ________________________________________________________________________________________
                    LoadPlacedWordList()

                    ' ** ----------------------------------------------------------------------------------
                    ' ** PROGRESS BAR [84]
                    ' ** ----------------------------------------------------------------------------------
                    IncrementProgressBar(1)

                    ' Get fonts, colors, and case for document
                    ' __________________________________________________________________________________________
                    GetFormattingProperties()

                    ' ** ----------------------------------------------------------------------------------
                    ' ** PROGRESS BAR [70]
                    ' ** ----------------------------------------------------------------------------------
                    IncrementProgressBar(1)

                    ' Check the layout of the sheet
                    ' __________________________________________________________________________________________
                    ActivityLayout()

                End If

            End If

            ' ** ----------------------------------------------------------------------------------
            ' ** PROGRESS BAR []
            ' ** ----------------------------------------------------------------------------------
            IncrementProgressBar(1)

            ' Draw
            ' __________________________________________________________________________________________
            DrawPage()

            ' ** ----------------------------------------------------------------------------------
            ' ** PROGRESS BAR [98]
            ' ** ----------------------------------------------------------------------------------
            IncrementProgressBar(1)

            ' Update the menu on the main window
            ' __________________________________________________________________________________________
            MStart.Workspace.MenuUpdate()

            ' ** ----------------------------------------------------------------------------------
            ' ** PROGRESS BAR [98]
            ' ** ----------------------------------------------------------------------------------
            MStart.Workspace.MyProgressBar.Value = 117
            ' Setting the bar to 117 and repainting shows it full before it is cleared.
            MStart.Workspace.Update()
            MStart.Workspace.MyProgressBar.Value = 0
            MStart.Workspace.Update()

            ' Both reports run after the page is drawn, so the puzzle is visible behind any
            ' message box. ActivityIsDirty is left unchanged on this path, whereas Generate sets
            ' it.
            ShowUnplacedWords()
            BadWordCheck()

        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        Finally
            ' Clearing the bar in Finally also covers the exception path.
            MStart.Workspace.MyProgressBar.Value = 0
            Cursor.Current = Cursors.Default
        End Try

    End Sub

    ' _____________________________________________________________________________________________
    ' Generate()
    ' _____________________________________________________________________________________________
    Public Overrides Sub Generate()

        ' Full regeneration, and the order matters. CreateActivityElements builds fresh tables.
        ' GridShapes marks blank labels before SetGridOverlay copies labels into direction lines,
        ' so placement sees the blanks. GenerateActivityData sets each word's Placed flag before
        ' LoadPlacedWordList runs. Formatting comes before ActivityLayout, which builds the clues
        ' and word bank.
        Try
            Cursor.Current = Cursors.WaitCursor
            Cursor.Show()

            ' Set up the progress bar
            ' __________________________________________________________________________________________
            MStart.Workspace.MyProgressBar.Minimum = 1
            ' Maximum 117 covers this path. Starting at 1, add 2 before the word list test and 4
            ' up to GenerateActivityData, which itself adds 100 or 101. Then add 3 more and 2
            ' around DrawPage, for at most 113. A WinForms ProgressBar throws if Value passes
            ' Maximum, and IncrementProgressBar would then report that exception.
            MStart.Workspace.MyProgressBar.Maximum = 117
            ' Pages is cleared next and a single page is added. ActivityLayout, AddClues and
            ' AddWordBank address that page as index 0, and AddWordBank may add one more.
            MStart.Workspace.MyProgressBar.Value = 1

            ' Clear document pages
            ' __________________________________________________________________________________________
            Pages.Clear()

            ' Adding a new page here!
            ' __________________________________________________________________________________________
            AddNewPage()

            ' ** ----------------------------------------------------------------------------------
            ' ** PROGRESS BAR [14]
            ' ** ----------------------------------------------------------------------------------
            IncrementProgressBar(1)

            ' Checks the status of the output text list according to the [ShowStartersOnly] property
            ' __________________________________________________________________________________________
            UpdateWordList()

            ' ** ----------------------------------------------------------------------------------
            ' ** PROGRESS BAR [28]
            ' ** ----------------------------------------------------------------------------------
            IncrementProgressBar(1)

            ' Load the working word list
            ' ________________________________________________________________________________________
            LoadWorkingWordList()

            ' Same guard as GenerateFromFile: with no words or no enabled direction, the old page
            ' contents are drawn without a new grid.
            If WorkingWordList.Count > 0 Then

                ' Get the search directional setting
                ' __________________________________________________________________________________________
                If GetSearchDirection() > 0 Then

                    ' ** ----------------------------------------------------------------------------------
                    ' ** PROGRESS BAR [42]
                    ' ** ----------------------------------------------------------------------------------
                    IncrementProgressBar(1)

                    ' Layout the sheet
                    ' __________________________________________________________________________________________
                    CreateActivityElements()

                    ' ** ----------------------------------------------------------------------------------
                    ' ** PROGRESS BAR [56]
                    ' ** ----------------------------------------------------------------------------------
                    IncrementProgressBar(1)

                    ' Prepare activity data
                    ' __________________________________________________________________________________________
                    GridShapes()

                    ' ** ----------------------------------------------------------------------------------
                    ' ** PROGRESS BAR [70]
                    ' ** ----------------------------------------------------------------------------------
                    IncrementProgressBar(1)

                    ' Must follow GridShapes and precede GenerateActivityData. It copies MyGrid
                    ' labels, blank flags included, into direction lines, and placement only ever
                    ' walks those lines.
                    SetGridOverlay()

                    ' ** ----------------------------------------------------------------------------------
                    ' ** PROGRESS BAR [70]
                    ' ** ----------------------------------------------------------------------------------
                    IncrementProgressBar(1)

                    ' Prepare activity data
                    ' __________________________________________________________________________________________
                    GenerateActivityData()

                    ' ** ----------------------------------------------------------------------------------
                    ' ** PROGRESS BAR [84]
                    ' ** ----------------------------------------------------------------------------------
                    IncrementProgressBar(1)

                    ' Load the placed word list
                    ' ________________________________________________________________________________________
                    LoadPlacedWordList()

                    ' ** ----------------------------------------------------------------------------------
                    ' ** PROGRESS BAR [84]
                    ' ** ----------------------------------------------------------------------------------
                    IncrementProgressBar(1)

                    ' Get fonts, colors, and case for document
                    ' __________________________________________________________________________________________
                    GetFormattingProperties()

                    ' ** ----------------------------------------------------------------------------------
                    ' ** PROGRESS BAR [70]
                    ' ** ----------------------------------------------------------------------------------
                    IncrementProgressBar(1)

                    ' Layout the document
                    ' __________________________________________________________________________________________
                    ActivityLayout()

                End If

            End If

            ' ** ----------------------------------------------------------------------------------
            ' ** PROGRESS BAR []
            ' ** ----------------------------------------------------------------------------------
            IncrementProgressBar(1)

            ' Draw
            ' __________________________________________________________________________________________
            DrawPage()

            ' ** ----------------------------------------------------------------------------------
            ' ** PROGRESS BAR [98]
            ' ** ----------------------------------------------------------------------------------
            IncrementProgressBar(1)

            ' Update the menu on the main window
            ' __________________________________________________________________________________________
            MStart.Workspace.MenuUpdate()

            ' ** ----------------------------------------------------------------------------------
            ' ** PROGRESS BAR [98]
            ' ** ----------------------------------------------------------------------------------
            MStart.Workspace.MyProgressBar.Value = 117
            MStart.Workspace.Update()
            MStart.Workspace.MyProgressBar.Value = 0
            MStart.Workspace.Update()

            ' Lists the words still in UnplacedWordList after the last of up to 100 layout
            ' attempts.
            ShowUnplacedWords()

            ' Scans the overlay lines of the final layout, so it must follow SetGridOverlay and
            ' placement.
            BadWordCheck()

            ' The new letters differ from anything saved, so the document is marked changed.
            ActivityIsDirty = True

        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        Finally
            MStart.Workspace.MyProgressBar.Value = 0
            Cursor.Current = Cursors.Default
        End Try

    End Sub

    ' _____________________________________________________________________________________________
    ' Refresh()
    ' _____________________________________________________________________________________________
    Public Overrides Sub Refresh()

        ' Re-formats and re-lays out the existing tables. Letters, blank flags, capsules and the
        ' table structure are left as they are; only Generate and GenerateFromFile rebuild them.
        Try
            Cursor.Current = Cursors.WaitCursor
            Cursor.Show()

            ' Set up the progress bar
            ' __________________________________________________________________________________________
            MStart.Workspace.MyProgressBar.Minimum = 1
            ' Six steps exactly. Start at 1, add 1 after SetupDocument, 2 when words exist, and 2
            ' after drawing and the menu update: that makes 6, so Maximum is reached but not
            ' passed. With no words the bar stops at 4 before the final set to 6.
            MStart.Workspace.MyProgressBar.Maximum = 6
            MStart.Workspace.MyProgressBar.Value = 1

            ' Confirm requirements for generating excercise.
            ' __________________________________________________________________________________________
            SetupDocument()

            ' Set up the progress bar
            ' __________________________________________________________________________________________
            IncrementProgressBar(1)

            ' Formatting precedes layout here, in the same order as Generate. ActivityLayout then
            ' rebuilds the clues and word bank from the current settings.
            If WorkingWordList.Count > 0 Then

                ' Get fonts, colors, and case for document
                ' __________________________________________________________________________________________
                GetFormattingProperties()

                ' Set up the progress bar
                ' __________________________________________________________________________________________
                IncrementProgressBar(1)

                ' Layout the document
                ' __________________________________________________________________________________________
                ActivityLayout()

                ' Set up the progress bar
                ' __________________________________________________________________________________________
                IncrementProgressBar(1)

            End If

            ' Draw
            ' __________________________________________________________________________________________
            DrawPage()

            ' Set up the progress bar
            ' __________________________________________________________________________________________
            IncrementProgressBar(1)


            ' Update the menu on the main window
            ' __________________________________________________________________________________________
            MStart.Workspace.MenuUpdate()

            ' Set up the progress bar
            ' __________________________________________________________________________________________
            IncrementProgressBar(1)


            ' ** ----------------------------------------------------------------------------------
            ' ** PROGRESS BAR [98]
            ' ** ----------------------------------------------------------------------------------
            MStart.Workspace.MyProgressBar.Value = 6
            MStart.Workspace.Update()
            MStart.Workspace.MyProgressBar.Value = 0
            MStart.Workspace.Update()

            ' A refresh can change fonts, colours and visibility, so the document is marked
            ' changed.
            ActivityIsDirty = True

        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        Finally
            MStart.Workspace.MyProgressBar.Value = 0
            Cursor.Current = Cursors.Default
        End Try

    End Sub

    ' _____________________________________________________________________________________________
    ' IncrementProgressBar()
    ' _____________________________________________________________________________________________
    Private Sub IncrementProgressBar(ByVal intIncrement As Integer)

        Try

            ' Raises Value by the given step and repaints the workspace, so the bar moves during
            ' long loops. If the result passes Maximum, the ProgressBar throws and the exception
            ' is reported here instead of reaching the caller.
            MStart.Workspace.MyProgressBar.Value += intIncrement
            MStart.Workspace.Update()

        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try

    End Sub

    ' _____________________________________________________________________________________________
    ' GetMaximumWords()
    ' _____________________________________________________________________________________________
    Public Overrides Function GetMaximumWords() As Integer

        Try

            ' ActivityMaximumWords is text. Integer.Parse accepts only a whole number in the
            ' current culture's form, so "25" gives 25 and "25.0" throws.
            Return Integer.Parse(General.ActivityMaximumWords)

        Catch ex As Exception
            ' After a reported parse failure the function falls off its end and returns 0, the
            ' default for Integer.
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try

    End Function

    ' _____________________________________________________________________________________________
    ' IsRandomized()
    ' _____________________________________________________________________________________________
    Public Overrides Function IsRandomized() As Boolean

        Try

            ' Always True: word order, direction, line and start position all come from Rnd in
            ' GenerateActivityData.
            Return True

        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try

    End Function

    ' _____________________________________________________________________________________________
    ' GetSearchDirection()
    ' _____________________________________________________________________________________________
    Private Function GetSearchDirection() As Integer

        Try
            ' Counts the eight direction flags that equal exactly "Yes"; "yes" or any other text
            ' counts as off. Three flags set to "Yes" give 3.
            Dim intDirectionCount As Integer = 0

            If SearchDirections.SearchEtoW = "Yes" Then intDirectionCount += 1
            If SearchDirections.SearchNEtoSW = "Yes" Then intDirectionCount += 1
            If SearchDirections.SearchNtoS = "Yes" Then intDirectionCount += 1
            If SearchDirections.SearchNWtoSE = "Yes" Then intDirectionCount += 1
            If SearchDirections.SearchSEtoNW = "Yes" Then intDirectionCount += 1
            If SearchDirections.SearchStoN = "Yes" Then intDirectionCount += 1
            If SearchDirections.SearchSWtoNE = "Yes" Then intDirectionCount += 1
            If SearchDirections.SearchWtoE = "Yes" Then intDirectionCount += 1

            ' Callers treat 0 as nothing to place and skip building the grid. On an exception the
            ' reported function also returns 0.
            GetSearchDirection = intDirectionCount
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try

    End Function

    ' _____________________________________________________________________________________________
    ' CreateActivityElements
    ' _____________________________________________________________________________________________
    Public Sub CreateActivityElements()

        ' Builds the empty structure both generation paths need: WordSearchTable with one label
        ' per cell, MyGrid over its letter cells, and one frame rectangle. Letters, sizes and
        ' blank flags are not set here; they come from GridShapes or GetActivityData, and then
        ' from ActivityLayout.
        Try
            Dim i As Integer = 0
            Dim ii As Integer = 0
            Dim iii As Integer = 0
            Dim iRows As Integer = 0
            Dim iCols As Integer = 0
            Dim sngWidth As Single = 0.0
            Dim sngHeight As Single = 0.0
            Dim sngLeft As Single = 0.0
            Dim sngTop As Single = 0.0
            Dim sngSquareSize As Single = 0.0
            Dim blnCoordinates As Boolean = False

            Dim objCell As CCell
            Dim objColumn As CColumn
            Dim objRow As CRow


            ' Determine if coordinates are on or off
            ' __________________________________________________________________________________________
            If Coordinates.CoordinatesVisible = "Yes" Then
                ' Only the exact string "Yes" turns coordinates on. GridShapes, ActivityLayout and
                ' GetFormattingProperties repeat the same test and must agree with it.
                blnCoordinates = True
            End If

            ' Get the number of rows and columns
            ' __________________________________________________________________________________________
            If blnCoordinates Then

                ' With coordinates the actual rows and columns are one higher each
                '1.1.11 - bug fix on coordinate grid size adjustment
                iRows = CInt(Grid.GridRows) + 1
                ' A setting of 10 rows and 12 columns gives 11 rows and 13 columns here. The extra
                ' column holds row letters and the extra row holds column numbers.
                iCols = CInt(Grid.GridColumns) + 1

            Else

                ' CInt rounds numeric text and throws on non-numeric text. Such an exception is
                ' reported before any table is cleared, so the previous tables stay as they were.
                iRows = CInt(Grid.GridRows)
                iCols = CInt(Grid.GridColumns)

            End If

            ii = iRows * iCols

            ' Remove the old elements
            ' --------------------------------------------------------------------------
            WordSearchTable.Columns.Clear()
            ' Capsules are not cleared here. GenerateActivityData and GetActivityData clear them
            ' before adding new ones.
            WordSearchTable.Rows.Clear()
            WordSearchTable.Cells.Clear()
            WordSearchTable.Rectangles.Clear()

            ' Create the columns
            ' __________________________________________________________________________________________
            For i = 0 To iCols - 1

                ' Create a new column
                ' --------------------------------------------------------------------------
                objColumn = New CColumn
                WordSearchTable.Columns.Add(objColumn)

            Next

            ' Create the rows
            ' __________________________________________________________________________________________
            For i = 0 To iRows - 1

                ' Create a new row
                ' --------------------------------------------------------------------------
                objRow = New CRow
                WordSearchTable.Rows.Add(objRow)

            Next

            ' Create the cells for each row
            ' __________________________________________________________________________________________
            For Each objRow In WordSearchTable.Rows

                ' Create the cells for this row
                ' --------------------------------------------------------------------------
                For Each objColumn In WordSearchTable.Columns

                    ' Create a new cell for this column
                    ' --------------------------------------------------------------------------
                    objCell = New CCell(objColumn.Index, objRow.Index)

                    ' Create a new label for this cell
                    ' --------------------------------------------------------------------------
                    Dim objLabel As CLabel = New CLabel
                    ' Each cell gets exactly one label, and every other method reaches the letter
                    ' through Labels(0).
                    objCell.Labels.Add(objLabel)
                    ' Cells are added row by row with columns inner, so the nth cell added sits at
                    ' row n \ iCols, column n Mod iCols. The index arithmetic in the MyGrid loops
                    ' and in SetGridOverlay depends on that order. Every cell is passed the key
                    ' "coordinate" here; letter cells are passed "grid" again when added to
                    ' MyGrid, and GetFormattingProperties chooses fonts by objCell.Key.
                    WordSearchTable.Cells.Add(objCell, "coordinate")

                    ' Increment the index
                    ' --------------------------------------------------------------------------
                    iii += 1

                Next

                ' Increment the index past the gap column
                ' --------------------------------------------------------------------------
                iii += 1

            Next

            ' Create the separate grid for collecting black lines
            ' __________________________________________________________________________________________
            MyGrid.Columns.Clear()
            ' MyGrid is rebuilt on every call, so its size always follows the current
            ' WordSearchTable.
            MyGrid.Rows.Clear()
            MyGrid.Cells.Clear()

            ' Create the columns
            ' __________________________________________________________________________________________
            If blnCoordinates Then

                ' In this case the MyGrid will have one less column and one less gap
                '1.1.11 - bug fix on coordinate grid size adjustment
                For i = 0 To iCols - 2

                    ' Create a new column
                    ' --------------------------------------------------------------------------
                    objColumn = New CColumn
                    ' With coordinates, MyGrid has one column and one row fewer than
                    ' WordSearchTable. Stopping at iCols - 2 gives exactly GridColumns columns.
                    MyGrid.Columns.Add(objColumn)

                Next

                ' Create the rows
                ' __________________________________________________________________________________________
                For i = 0 To iRows - 2

                    ' Create a new row
                    ' --------------------------------------------------------------------------
                    objRow = New CRow
                    MyGrid.Rows.Add(objRow)

                Next

                ' Create the cells for each row
                ' __________________________________________________________________________________________
                iii = 1
                ' Starting at index 1 skips column 0 of row 0, and the extra increment after each
                ' row skips column 0 of the next row. With iCols = 11, row 0 takes cells 1 to 10;
                ' iii then becomes 11 and is bumped to 12, the first letter cell of row 1. The
                ' last row, which holds column numbers, is never reached because only iRows - 1
                ' rows are walked.
                For Each objRow In MyGrid.Rows

                    ' Create the cells for this row
                    ' --------------------------------------------------------------------------
                    For Each objColumn In MyGrid.Columns

                        ' Create a new cell for this column
                        ' --------------------------------------------------------------------------
                        objCell = New CCell()

                        ' Populate with the values from the Grid cell
                        ' --------------------------------------------------------------------------
                        objCell = WordSearchTable.Cells.Item(iii)
                        ' BaseIndex records the cell's position in WordSearchTable. Overlay labels
                        ' copy it, so a placed word's first and last letters can become capsule
                        ' CellStart and CellEnd in table positions.
                        objCell.BaseIndex = iii

                        ' Create a new label for this cell
                        ' --------------------------------------------------------------------------
                        MyGrid.Cells.Add(objCell, "grid")

                        ' Increment the index
                        ' --------------------------------------------------------------------------
                        iii += 1

                    Next

                    ' Increment the index past the gap column
                    ' --------------------------------------------------------------------------
                    iii += 1

                Next

            Else

                ' Create the columns
                ' __________________________________________________________________________________________
                For i = 0 To iCols - 1

                    ' Create a new column
                    ' --------------------------------------------------------------------------
                    objColumn = New CColumn
                    MyGrid.Columns.Add(objColumn)

                Next

                ' Create the rows
                ' __________________________________________________________________________________________
                For i = 0 To iRows - 1

                    ' Create a new row
                    ' --------------------------------------------------------------------------
                    objRow = New CRow
                    MyGrid.Rows.Add(objRow)

                Next

                ' Create the cells for each row
                ' __________________________________________________________________________________________
                iii = 0
                ' Without coordinates, MyGrid takes every WordSearchTable cell in the same order,
                ' so BaseIndex equals the MyGrid position.
                For Each objRow In MyGrid.Rows

                    ' Create the cells for this row
                    ' --------------------------------------------------------------------------
                    For Each objColumn In MyGrid.Columns

                        ' Create a new cell for this column
                        ' --------------------------------------------------------------------------
                        objCell = New CCell()

                        ' Populate with the values from the Grid cell
                        ' --------------------------------------------------------------------------
                        objCell = WordSearchTable.Cells.Item(iii)
                        ' Set on this path too, because placement always reads BaseIndex from the
                        ' overlay labels regardless of coordinates.
                        objCell.BaseIndex = iii

                        ' Create a new label for this cell
                        ' --------------------------------------------------------------------------
                        MyGrid.Cells.Add(objCell, "grid")

                        ' Increment the index
                        ' --------------------------------------------------------------------------
                        iii += 1

                    Next

                Next

            End If

            ' Add a rectangle
            ' --------------------------------------------------------------------------------------
            Dim objRectangle As CRectangle = New CRectangle()
            ' Only one rectangle is kept, at index 0. ActivityLayout sizes Rectangles(0), and
            ' GetFormattingProperties decides whether it is visible.
            WordSearchTable.Rectangles.Add(objRectangle)


        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try

    End Sub

    ''' <summary>
    ''' Marks MyGrid cells as blank, setting both the cell's and its label's Blank flag, to cut a
    ''' shape out of the letter area. Only "Frame", "Holes" and "LShape" change anything; any other
    ''' GridShapes value leaves a full rectangle. Generate calls it on freshly built cells, before
    ''' SetGridOverlay.
    ''' </summary>
    Private Sub GridShapes()

        Try
            Dim i As Integer = 0
            Dim ii As Integer = 0
            Dim iFirstCol As Integer = 0
            Dim iFirstRow As Integer = 0
            Dim iRandom As Integer = 0
            Dim blnCoordinates As Boolean = False
            Dim IColumns As Integer = 0
            Dim iRows As Integer = 0
            Dim iBlankStart As Integer = 0
            Dim iBlankEnd As Integer = 0

            Dim iStartBlankCol As Integer = 0
            Dim iStartBlankRow As Integer = 0
            Dim iEndBlankCol As Integer = 0
            Dim iEndBlankRow As Integer = 0
            Dim iRowIndex As Integer = 0
            Dim iKeep As Integer = 0
            Dim iCoordIncrease As Integer = 0
            Dim sngSquareSize As Single = 0.0

            Dim iRowOffSet As Integer = 0
            Dim objCell As CCell
            Dim objGridSection As CGridSection
            Dim objGridSection2 As CGridSection
            Dim objGridSection3 As CGridSection
            Dim objGridSection4 As CGridSection

            ' Determine if coordinates are on or off
            ' __________________________________________________________________________________________
            If Coordinates.CoordinatesVisible = "Yes" Then
                blnCoordinates = True
                ' Column numbers of MyGrid cells still count the coordinate column 0 of
                ' WordSearchTable, so column bounds shift by one when coordinates are on. Row
                ' numbers need no shift because the coordinate row is the last one.
                iCoordIncrease = 1
            End If

            ' Black out squares if on the table
            ' --------------------------------------------------------------------------------------
            If Grid.GridShapes = "Frame" Then
                ' Create a frame effect
                ' ____________________________________________________________________________________
                ' There are 9 sections to the frame.  It is a grid of 9 squares, 3 by 3.  The four
                ' edges of the grid are the frame.  For this activity, all square are the same size.

                ' By making sure that Columns / 3 and Rows / 3 are even numbers, each black square 
                ' is the same size.  All rows and columns MUST be even numbers

                ' Set the size of the columns
                ' ____________________________________________________________________________________
                IColumns = MyGrid.Columns.Count - ((MyGrid.Columns.Count \ 3) * 2)

                ' Set the size of the rows
                ' ____________________________________________________________________________________
                iRows = MyGrid.Rows.Count - ((MyGrid.Rows.Count \ 3) * 2)

                ' Set up the first column
                ' Only black out if square is in the frame
                ' ____________________________________________________________________________________
                iBlankStart = (MyGrid.Columns.Count - IColumns) \ 2 + iCoordIncrease

                ' Set up the first row
                ' Only black out if square is in the frame
                ' ____________________________________________________________________________________
                iRowOffSet = (MyGrid.Rows.Count - iRows) \ 2

                ' Now black the squares out
                ' __________________________________________________________________________________________
                For Each objCell In MyGrid.Cells

                    ' Check the columns
                    ' ----------------------------------------------------------------------------------
                    If objCell.ColNumber >= iBlankStart And objCell.ColNumber < iBlankStart + IColumns Then

                        ' Check the rows
                        ' ------------------------------------------------------------------------------
                        If objCell.RowNumber >= iRowOffSet And objCell.RowNumber < iRowOffSet + iRows Then

                            ' Set values to the square
                            ' --------------------------------------------------------------------------
                            objCell.Labels(0).Blank = True
                            ' Frame: the middle third in each direction is blanked, leaving a ring
                            ' of letters. With 10 columns, 10 \ 3 = 3, so IColumns = 10 - 6 = 4
                            ' and iBlankStart = (10 - 4) \ 2 = 3, blanking columns 3 to 6. With 12
                            ' rows, 12 - 8 = 4 rows are blanked starting at (12 - 4) \ 2 = 4,
                            ' which is rows 4 to 7.
                            objCell.Blank = True

                        End If

                    End If

                Next

            End If

            ' Create some holes in the table
            ' __________________________________________________________________________________________
            If Grid.GridShapes = "Holes" Then

                ' Set the shape counts according to the holes
                '1.1.11 - bug fix on coordinate grid size adjustment
                objGridSection = New CGridSection
                ' Holes: MyGrid is split into four quadrants (1 top left, 2 top right, 3 bottom
                ' left, 4 bottom right), and CalculateHole on each gives the block to blank inside
                ' it.
                objGridSection2 = New CGridSection
                objGridSection3 = New CGridSection
                objGridSection4 = New CGridSection

                ' Set the section widths
                ' __________________________________________________________________________________________
                objGridSection.NumberOfCols = CInt(MyGrid.Columns.Count \ 2)
                ' When the column count is odd, the right-hand quadrants take the extra column: 11
                ' columns split into 5 and 6.
                objGridSection2.NumberOfCols = MyGrid.Columns.Count - objGridSection.NumberOfCols
                objGridSection3.NumberOfCols = objGridSection.NumberOfCols
                objGridSection4.NumberOfCols = objGridSection2.NumberOfCols

                ' Set the section heights
                ' __________________________________________________________________________________________
                objGridSection.NumberOfRows = CInt(MyGrid.Rows.Count \ 2)
                ' Likewise, the lower quadrants take the extra row: 9 rows split into 4 and 5.
                objGridSection2.NumberOfRows = objGridSection.NumberOfRows
                objGridSection3.NumberOfRows = MyGrid.Rows.Count - objGridSection.NumberOfRows
                objGridSection4.NumberOfRows = objGridSection3.NumberOfRows

                ' Set the coordinates of the first black hole
                ' __________________________________________________________________________________________
                ' Set the size of the columns
                ' ____________________________________________________________________________________
                objGridSection.FirstCol = 0 + iCoordIncrease
                ' First and last columns are inclusive and shifted by iCoordIncrease. With 10
                ' columns and no coordinates, sections 1 and 3 span columns 0 to 4 and sections 2
                ' and 4 span 5 to 9.
                objGridSection.LastCol = objGridSection.NumberOfCols - 1 + iCoordIncrease

                ' Set the section 2 width
                objGridSection2.FirstCol = objGridSection.LastCol + 1
                objGridSection2.LastCol = MyGrid.Columns.Count - 1 + iCoordIncrease

                ' Set the vertical but horozontally across
                objGridSection3.FirstCol = objGridSection.FirstCol
                objGridSection3.LastCol = objGridSection.LastCol

                ' Set the vertical but horozontally across
                objGridSection4.FirstCol = objGridSection2.FirstCol
                objGridSection4.LastCol = objGridSection2.LastCol

                ' Set the size of the rows
                ' ____________________________________________________________________________________
                objGridSection.FirstRow = 0
                ' Rows are not shifted: row 0 is the top letter row whether or not coordinates are
                ' on.
                objGridSection.LastRow = objGridSection.NumberOfRows - 1

                ' Set the section 3 height
                ' ____________________________________________________________________________________
                objGridSection3.FirstRow = objGridSection.LastRow + 1
                objGridSection3.LastRow = MyGrid.Rows.Count - 1

                ' Set the vertical and horizontally down
                ' ____________________________________________________________________________________
                objGridSection2.FirstRow = 0
                objGridSection2.LastRow = objGridSection.LastRow

                ' Set the vertical and horizontally down
                ' ____________________________________________________________________________________
                objGridSection4.FirstRow = objGridSection3.FirstRow
                objGridSection4.LastRow = objGridSection3.LastRow

                ' Calculate the blank area.  Since they all the same size, we only need to do this for 1
                ' __________________________________________________________________________________________
                objGridSection.CalculateHole()
                ' The tests below read FirstBlankCol, LastBlankCol, FirstBlankRow and LastBlankRow
                ' as set by these calls. The first of each pair is inclusive and the last is
                ' exclusive.
                objGridSection2.CalculateHole()
                objGridSection3.CalculateHole()
                objGridSection4.CalculateHole()

                ' Create a blank hole in the form
                ' __________________________________________________________________________________________
                For Each objCell In MyGrid.Cells

                    ' Check the columns
                    ' ----------------------------------------------------------------------------------
                    If objCell.ColNumber >= objGridSection.FirstBlankCol And objCell.ColNumber < objGridSection.LastBlankCol And _
                        objCell.RowNumber >= objGridSection.FirstBlankRow And objCell.RowNumber < objGridSection.LastBlankRow Then

                        ' Set values to the square
                        ' --------------------------------------------------------------------------
                        objCell.Labels(0).Blank = True
                        ' Because of ElseIf, each cell is tested against sections 1 to 4 in order
                        ' and blanked by the first block that contains it; one match is enough to
                        ' blank it.
                        objCell.Blank = True


                    ElseIf objCell.ColNumber >= objGridSection2.FirstBlankCol And objCell.ColNumber < objGridSection2.LastBlankCol And _
                                objCell.RowNumber >= objGridSection2.FirstBlankRow And objCell.RowNumber < objGridSection2.LastBlankRow Then

                        ' Set values to the square
                        ' --------------------------------------------------------------------------
                        objCell.Labels(0).Blank = True
                        objCell.Blank = True

                    ElseIf objCell.ColNumber >= objGridSection3.FirstBlankCol And objCell.ColNumber < objGridSection3.LastBlankCol And _
                              objCell.RowNumber >= objGridSection3.FirstBlankRow And objCell.RowNumber < objGridSection3.LastBlankRow Then

                        ' Set values to the square
                        ' --------------------------------------------------------------------------
                        objCell.Labels(0).Blank = True
                        objCell.Blank = True

                    ElseIf objCell.ColNumber >= objGridSection4.FirstBlankCol And objCell.ColNumber < objGridSection4.LastBlankCol And _
                             objCell.RowNumber >= objGridSection4.FirstBlankRow And objCell.RowNumber < objGridSection4.LastBlankRow Then

                        ' Set values to the square
                        ' --------------------------------------------------------------------------
                        objCell.Labels(0).Blank = True
                        objCell.Blank = True

                    End If

                Next

            End If

            ' Make a corner shape in the table
            ' __________________________________________________________________________________________
            If Grid.GridShapes = "LShape" Then

                ' Set width
                ' Sizes are the same as the space  
                ' ____________________________________________________________________________________
                IColumns = MyGrid.Columns.Count \ 2
                ' LShape: one quadrant is blanked, half the columns by half the rows rounded down,
                ' leaving an L of letters. A grid of 10 columns by 9 rows loses a block 5 columns
                ' by 4 rows.
                iRows = MyGrid.Rows.Count \ 2

                ' Set position on the table
                ' __________________________________________________________________________________________
                iRandom = CInt(Int(2 * Rnd()))

                ' Rnd returns a value in [0, 1), so Int(2 * Rnd()) is 0 or 1 with equal chance. 0
                ' puts the block at the left edge; 1 puts it so that it ends at the last column.
                If iRandom = 0 Then

                    ' Left side of the page
                    ' ____________________________________________________________________________________
                    iBlankStart = 0 + iCoordIncrease

                Else

                    ' Right side of the page
                    ' ____________________________________________________________________________________
                    iBlankStart = MyGrid.Columns.Count - IColumns + iCoordIncrease

                End If

                ' Set up the first row
                ' Only black out if square is in the frame
                ' ____________________________________________________________________________________
                iRandom = CInt(Int(2 * Rnd()))
                If iRandom = 0 Then

                    ' Top of the page
                    ' ____________________________________________________________________________________
                    iBlankEnd = 0

                Else

                    ' The lower choice starts the block so that it ends on the last row: 9 rows
                    ' with iRows = 4 start at row 5 and cover rows 5 to 8.
                    iBlankEnd = MyGrid.Rows.Count - iRows

                End If

                ' Now black the squares out
                ' __________________________________________________________________________________________
                For Each objCell In MyGrid.Cells

                    ' Check the columns
                    ' ----------------------------------------------------------------------------------
                    If objCell.ColNumber >= iBlankStart And objCell.ColNumber < iBlankStart + IColumns Then

                        ' Check the rows
                        ' ------------------------------------------------------------------------------
                        If objCell.RowNumber >= iBlankEnd And objCell.RowNumber < iBlankEnd + iRows Then

                            ' Set values to the square
                            ' --------------------------------------------------------------------------
                            objCell.Labels(0).Blank = True
                            ' Placement, the random fill and ActivityLayout all test
                            ' Labels(0).Blank, so in this class the label's flag is the one that
                            ' takes effect.
                            objCell.Blank = True

                        End If

                    End If

                Next

            End If


        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try

    End Sub

    ' _____________________________________________________________________________________________
    ' ActivityLayout()
    ' _____________________________________________________________________________________________
    Public Sub ActivityLayout()

        ' Sizes and positions everything on page 0: the square size, columns, rows, cells and
        ' labels, the coordinate texts, the frame rectangle and the capsule end points. It then
        ' builds the clues and word bank below the grid. It places no letters, so Refresh can call
        ' it any number of times.
        Try
            Dim i As Integer = 0
            Dim ii As Integer = 0
            Dim intStartHeaderRow As Integer = 0
            Dim iRows As Integer = 0
            Dim iCols As Integer = 0
            Dim iFirstCol As Integer = 0
            Dim iFirstRow As Integer = 0
            Dim iCurrentColumn As Integer = 0
            Dim sngWriteLineSize As Single = 0.0
            Dim sngFormulaSize As Single = 0.0
            Dim sngWidthDivider As Single = 0.0
            Dim sngHeightDivider As Single = 0.0
            Dim sngTextHeight As Single = 0.0
            Dim sngMaxTextWidth As Single = 0.0
            Dim sngMaxNumberOfChars As Single = 0.0
            Dim sngSquareSize As Single = 0.0
            Dim sngLeft As Single = 0.0
            Dim sngTop As Single = 0.0
            Dim sngRight As Single = 0.0
            Dim sngBottom As Single = 0.0
            Dim sngTableheight As Single = 0.0
            Dim sngTableWidth As Single = 0.0
            Dim sngWidth As Single = 0.0
            Dim sngHeight As Single = 0.0
            Dim sngGridFontHeight As Single = 0.0
            Dim sngGridFontWidth As Single = 0.0
            Dim sngLabelLeft As Single = 0.0
            Dim sngLabelTop As Single = 0.0
            Dim sngFontSizeDiff As Single = 0.0

            ' Always the first page. The grid lives there, and its work area bounds the space the
            ' grid may use.
            Dim objPage As CPage = Pages.Item(0)
            Dim objTable As CTable

            Dim objCell As CCell
            Dim objColumn As CColumn
            Dim objRow As CRow
            Dim objLabel As CLabel
            Dim objCapsule As CCapsule

            ' Get the work area
            ' --------------------------------------------------------------------------------------
            objTable = objPage.WorkArea

            ' Get the size of the grid 
            ' __________________________________________________________________________________________
            iRows = WordSearchTable.Rows.Count
            iCols = WordSearchTable.Columns.Count
            ' iFirstRow is the index of the last row, the row that holds column numbers when
            ' coordinates are on.
            iFirstRow = iRows - 1

            ' GridSquareSize is scaled by 2.2, then capped so the whole table fits the work area.
            ' Size 20 gives 44. A work area 600 wide with 11 columns allows 54.5, and 500 high
            ' with 11 rows allows about 45.5, so 44 stays. Size 30 gives 66, which is cut to 54.5
            ' and then to about 45.5.
            sngSquareSize = CSng(Grid.GridSquareSize) * 2.2

            ' Format the column widths
            ' __________________________________________________________________________________________
            sngWidth = objTable.Width / iCols
            If sngSquareSize > sngWidth Then sngSquareSize = sngWidth

            sngHeight = objTable.Height / iRows
            If sngSquareSize > sngHeight Then sngSquareSize = sngHeight

            ' Set the size of the tables
            ' __________________________________________________________________________________________
            WordSearchTable.Width = iCols * sngSquareSize
            ' The table is centred horizontally. Eleven squares of 44 are 484 wide, so in a
            ' 600-wide area starting at 36 the table begins at 36 + 58 = 94.
            WordSearchTable.Left = objTable.Left + ((objTable.Width - WordSearchTable.Width) / 2)

            WordSearchTable.Top = objTable.Top
            ' The table is top-aligned, and its height is rows times the square size. AddClues and
            ' AddWordBank place their content relative to its bottom edge.
            WordSearchTable.Height = iRows * sngSquareSize

            sngLeft = WordSearchTable.Left
            For Each objColumn In WordSearchTable.Columns

                ' Set the column size
                ' --------------------------------------------------------------------------
                iCurrentColumn = objColumn.Index
                ' Columns are laid edge to edge from the table's left side, each one square wide
                ' and as tall as the table.
                objColumn.Left = sngLeft
                objColumn.Top = WordSearchTable.Top
                objColumn.Width = sngSquareSize
                objColumn.Height = WordSearchTable.Height

                ' Set up for next column
                ' --------------------------------------------------------------------------
                sngLeft = objColumn.Left + objColumn.Width

            Next

            sngTop = WordSearchTable.Top
            For Each objRow In WordSearchTable.Rows

                ' Set the row size
                ' --------------------------------------------------------------------------
                iCurrentColumn = objRow.Index
                ' Rows run down from the table's top, each spanning the full table width.
                objRow.Left = WordSearchTable.Left
                objRow.Width = WordSearchTable.Width
                objRow.Height = sngSquareSize
                objRow.Top = sngTop

                ' Set up for next row
                ' --------------------------------------------------------------------------
                sngTop = objRow.Top + objRow.Height

            Next

            sngWidthDivider = sngSquareSize

            '1.1.11 moved this set of code up a few lines because the label stuff doesn't work
            ' until the cell is sized and placed
            ' __________________________________________________________________________________________
            For Each objCell In WordSearchTable.Cells

                ' Set the cell size to that of the column
                ' ------------------------------------------------------------------------------
                objCell.Left = WordSearchTable.Columns.Item(objCell.ColNumber).Left
                ' Each cell takes its rectangle from its own column and row by ColNumber and
                ' RowNumber, so this loop must follow the two loops above.
                objCell.Width = WordSearchTable.Columns.Item(objCell.ColNumber).Width
                objCell.Height = WordSearchTable.Rows.Item(objCell.RowNumber).Height
                objCell.Top = WordSearchTable.Rows.Item(objCell.RowNumber).Top

                ' Blank cells get no borders set here. Letter cells get all four, and coordinate
                ' cells have theirs cleared below.
                If Not objCell.Labels(0).Blank Then

                    ' Adjust borders of table
                    ' --------------------------------------------------------------------------
                    objCell.Borders.Right = True
                    objCell.Borders.Bottom = True
                    objCell.Borders.Left = True
                    objCell.Borders.Top = True

                End If

                ' Set the label size of the text labels to be a little wider and higher than the cells
                ' ------------------------------------------------------------------------------
                objCell.Labels(0).Left = objCell.Left
                ' The label covers the cell exactly, so the centred alignment set by
                ' GetFormattingProperties centres each letter in its square.
                objCell.Labels(0).Width = objCell.Width
                objCell.Labels(0).Height = objCell.Height
                objCell.Labels(0).Top = objCell.Top

            Next

            ' Set the column headers to letters
            ' __________________________________________________________________________________________
            If Coordinates.CoordinatesVisible = "Yes" Then
                ' Row letters. Cells are visited row by row from row 0, and ii starts at the row
                ' count minus one. With 11 rows, row 0 receives GetLetterForNumber(10) and row 9
                ' receives GetLetterForNumber(1); the last row is skipped.
                ii = WordSearchTable.Rows.Count - 1
                i = 1
                For Each objCell In WordSearchTable.Cells
                    If objCell.ColNumber = 0 Then
                        objCell.Borders.Left = False
                        objCell.Borders.Top = False
                        objCell.Borders.Bottom = False
                        objCell.Borders.Right = False
                        If objCell.RowNumber <> iFirstRow Then
                            objCell.Labels(0).Text = GetLetterForNumber(ii, True)
                            ii = ii - 1
                        End If

                    End If
                    ' Set the row headers
                    ' ------------------------------------------------------------------------------
                    If objCell.RowNumber = iFirstRow Then
                        objCell.Borders.Left = False
                        objCell.Borders.Top = False
                        objCell.Borders.Bottom = False
                        objCell.Borders.Right = False
                        ' Column numbers in the last row count up from 1 at column 1. Column 0 of
                        ' that row, the corner, gets no text here.
                        If objCell.ColNumber <> 0 Then
                            objCell.Labels(0).Text = i.ToString
                            i = i + 1
                        End If
                    End If
                Next

            End If

            ' Set the rectangle around the grid
            ' __________________________________________________________________________________________
            If Coordinates.CoordinatesVisible = "Yes" Then

                ' Reduce the size of the rectangle to accomodate coordinates
                WordSearchTable.Rectangles(0).Width = WordSearchTable.Width - WordSearchTable.Columns(0).Width
                ' With coordinates, the frame leaves out column 0 and one row's height. The
                ' coordinate row is the last row, so keeping the table's top and starting at
                ' column 1 frames exactly the letter area.
                WordSearchTable.Rectangles(0).Height = WordSearchTable.Height - WordSearchTable.Rows(0).Height
                WordSearchTable.Rectangles(0).Left = WordSearchTable.Columns(1).Left
                WordSearchTable.Rectangles(0).Top = WordSearchTable.Top

            Else

                ' Use the entire table
                WordSearchTable.Rectangles(0).Width = WordSearchTable.Width
                ' Without coordinates, the frame is the whole table.
                WordSearchTable.Rectangles(0).Height = WordSearchTable.Height
                WordSearchTable.Rectangles(0).Left = WordSearchTable.Left
                WordSearchTable.Rectangles(0).Top = WordSearchTable.Top

            End If

            ' Set the sizes and locations of the capsules
            ' __________________________________________________________________________________________
            For Each objCapsule In WordSearchTable.Capsules

                ' Capsule ends are the centres of the first and last letter cells, looked up by
                ' the WordSearchTable positions stored in CellStart and CellEnd. They are
                ' recomputed on every layout, so answers follow any change of square size, and any
                ' coordinates loaded from file are replaced here.
                objCapsule.X1 = WordSearchTable.Cells.Item(objCapsule.CellStart).Left + (WordSearchTable.Cells.Item(objCapsule.CellStart).Width / 2)
                objCapsule.Y1 = WordSearchTable.Cells.Item(objCapsule.CellStart).Top + (WordSearchTable.Cells.Item(objCapsule.CellStart).Height / 2)
                objCapsule.X2 = WordSearchTable.Cells.Item(objCapsule.CellEnd).Left + (WordSearchTable.Cells.Item(objCapsule.CellEnd).Width / 2)
                objCapsule.Y2 = WordSearchTable.Cells.Item(objCapsule.CellEnd).Top + (WordSearchTable.Cells.Item(objCapsule.CellEnd).Height / 2)
                ' Every cell is sngSquareSize by sngSquareSize, so both branches give the same
                ' value.
                If WordSearchTable.Cells.Item(objCapsule.CellEnd).Height < WordSearchTable.Cells.Item(objCapsule.CellEnd).Width Then
                    objCapsule.CellWidth = WordSearchTable.Cells.Item(objCapsule.CellEnd).Height
                Else
                    objCapsule.CellWidth = WordSearchTable.Cells.Item(objCapsule.CellEnd).Width
                End If

            Next

            ' Clues are built before the word bank because AddWordBank reads MyClues.Visible and
            ' the clue table heights to decide where the word bank goes.
            If Clues.CluesVisible = "Yes" Then

                MyClues.Visible = True
                AddClues()

            Else

                MyClues.Visible = False

            End If

            ' The word bank is built last, after any clues have been placed.
            If WordBank.WordBankVisible = "Yes" Then

                MyWordBank.Visible = True
                AddWordBank()

            Else

                MyWordBank.Visible = False

            End If

        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try

    End Sub

    ' _____________________________________________________________________________________________
    ' AddClues
    ' _____________________________________________________________________________________________
    Private Sub AddClues()

        Try
            Dim i As Integer = 0
            Dim sngLeft As Single = 0.0
            Dim sngContentLeft As Single = 0.0
            Dim sngContentWidth As Single = 0.0
            Dim sngContentTop As Single = 0.0
            Dim sngContentHeight As Single = 0.0

            i = 0

            ' Clues go on page 0, starting at the grid's bottom edge and using the work area's
            ' full width. They get the work area height minus the grid height: a 700-high area
            ' with a 450-high grid leaves 250. PlacedWordList is passed as the word source.
            Dim objTable As CTable = Pages.Item(i).WorkArea

            ' Calculate the size of the clue section
            ' __________________________________________________________________________________________
            ' Assume that the clues will go to the bottom of the page if they will fit
            ' __________________________________________________________________________________________
            ' Get the left of the worksheet page
            sngContentLeft = objTable.Left

            ' Get the width of the worksheet page
            sngContentWidth = objTable.Width


            ' Get the Top of the worksheet page after the location of where the word search ends
            ' -----------------------------------------------------------------------------------------------
            sngContentTop = WordSearchTable.Top + WordSearchTable.Height

            ' Get the available height of the worksheet page for the clues
            ' -----------------------------------------------------------------------------------------------
            sngContentHeight = Pages(0).WorkArea.Height - WordSearchTable.Height

            ' Build the clues
            MyClues.Build(Me, PlacedWordList, True, Clues.MyCluesFont, Clues.MyCluesColor, sngContentWidth, sngContentLeft, _
                sngContentTop, sngContentHeight, i)

        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try

    End Sub

    ' _____________________________________________________________________________________________
    ' AddWordBank
    ' _____________________________________________________________________________________________
    Private Sub AddWordBank()

        Try
            Dim iPageNumber As Integer = 0
            Dim sngLeft As Single = 0.0
            Dim sngContentLeft As Single = 0.0
            Dim sngContentWidth As Single = 0.0
            Dim sngContentTop As Single = 0.0
            Dim sngContentHeight As Single = 0.0
            Dim sngMyWordBankHeight As Single = 0.0
            Dim sngMyWordBankTop As Single = 0.0
            Dim sngWordBankHeight As Single = 0.0

            iPageNumber = 0

            ' objPage is page 0's work area and is used only for the height and top when there are
            ' no clues. Left and width come from the last page.
            Dim objPage As CTable = Pages.Item(0).WorkArea

            ' Calculate the size of the clue section
            ' __________________________________________________________________________________________
            ' Assume that the clues will go to the bottom of the page if they will fit
            ' __________________________________________________________________________________________

            ' The last page is the one to check
            iPageNumber = Pages.Count - 1
            ' Get the left of the worksheet page
            sngContentLeft = Pages(iPageNumber).Left

            ' Get the width of the worksheet page
            sngContentWidth = Pages(iPageNumber).Width

            ' Get the available height of the worksheet page for the clues
            ' -----------------------------------------------------------------------------------------------
            sngContentHeight = 0.0
            ' With clues, the room left is the last page's clue table height minus the height it
            ' actually uses, minus a 15-unit gap. Without clues it is the work area height minus
            ' the grid height minus 15, for example 700 - 450 - 15 = 235. MyClues.Tables must
            ' therefore have an entry at the last page's index.
            If MyClues.Visible = True Then
                ' With clues
                sngContentHeight = MyClues.Tables(iPageNumber).Height - MyClues.Tables(iPageNumber).ActualHeight - 15.0
            Else
                ' Without clues 
                sngContentHeight = objPage.Height - WordSearchTable.Height - 15.0
            End If

            ' GetRequiredSpace measures the bank for this width, word list, text case, font and
            ' column count before anything is built.
            sngWordBankHeight = MyWordBank.GetRequiredSpace(sngContentWidth, PlacedWordList, WordBank.WordBankTextCase, _
                WordBank.MyWordBankFont, CInt(WordBank.WordBankColumns))

            ' If the bank does not fit, a new page is added and the bank goes 10 units below that
            ' page's header. With the 235 above, a bank needing 300 moves to a new page.
            If sngWordBankHeight > sngContentHeight Then
                AddNewPage()
                iPageNumber = Pages.Count - 1


                sngMyWordBankTop = Pages.Item(iPageNumber).Header.Top + Pages.Item(iPageNumber).Header.Height + 10.0
                MyWordBank.Build(sngContentLeft, sngContentWidth, sngMyWordBankTop, PlacedWordList, iPageNumber, WordBank.WBBorder.MyWordBankBorderColor, CSng(WordBank.WBBorder.WordBankBorderWidth), WordBank.WBBorder.WordBankBorderVisible, WordBank.WordBankTextCase, WordBank.WordBankWordOrder, WordBank.MyWordBankFont, CInt(WordBank.WordBankColumns), WordBank.MyWordBankColor, WordBank.WordBankNumbered)
            Else

                ' Otherwise the bank goes 15 units below the clues' used height, or 15 below the
                ' grid, whose top is the work area's top.
                If MyClues.Visible = True Then
                    ' With clues
                    sngMyWordBankTop = MyClues.Tables(iPageNumber).Top + MyClues.Tables(iPageNumber).ActualHeight + 15.0
                Else
                    'Without clues
                    sngMyWordBankTop = objPage.Top + WordSearchTable.Height + 15.0
                End If

                MyWordBank.Build(sngContentLeft, sngContentWidth, sngMyWordBankTop, PlacedWordList, iPageNumber, WordBank.WBBorder.MyWordBankBorderColor, CSng(WordBank.WBBorder.WordBankBorderWidth), WordBank.WBBorder.WordBankBorderVisible, WordBank.WordBankTextCase, WordBank.WordBankWordOrder, WordBank.MyWordBankFont, CInt(WordBank.WordBankColumns), WordBank.MyWordBankColor, WordBank.WordBankNumbered)
            End If

        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try

    End Sub

    ' _____________________________________________________________________________________________
    ' SetGridOverlay()
    ' _____________________________________________________________________________________________
    Public Sub SetGridOverlay()

        ' Turns MyGrid into eight lists of lines, one per direction, so placement and the bad word
        ' scan can treat every direction as a row read from start to end. Column 6 holds rows read
        ' west to east and column 2 the same rows reversed. Column 0 holds columns read north to
        ' south and column 4 reversed. Column 7 holds down-right diagonals and column 3 reversed;
        ' column 5 holds up-right diagonals and column 1 reversed.
        Try
            Dim i As Integer = 0
            Dim ii As Integer = 0
            Dim iii As Integer = 0
            Dim iI2 As Integer = 0
            Dim iRows As Integer = 0
            Dim iCols As Integer = 0
            Dim iCount As Integer = 0
            Dim iMoveAcross As Integer = 0
            Dim iMoveDown As Integer = 0

            Dim objCell As CCell
            Dim objColumn As CColumn
            Dim objRow As CRow
            Dim objRow2 As CRow
            Dim objLabel As CLabel
            Dim iOffSet As Integer = 0

            ' Remove the old elements
            ' __________________________________________________________________________________________
            GridOverlay.Columns.Clear()

            ' Create the columns
            ' __________________________________________________________________________________________
            For i = 0 To 7

                ' Create a new column
                ' --------------------------------------------------------------------------
                objColumn = New CColumn
                ' Exactly eight columns, indexes 0 to 7, matching the direction numbers used in
                ' GenerateActivityData and saved as capsule Direction.
                GridOverlay.Columns.Add(objColumn)

            Next

            ' Determine the size of the overall grid
            ' __________________________________________________________________________________________
            iRows = MyGrid.Rows.Count
            iCols = MyGrid.Columns.Count

            ' Initialize the number
            ' __________________________________________________________________________________________
            iOffSet = MyGrid.Rows.Count + MyGrid.Columns.Count - 1
            ' iMoveAcross, the longer side, is only an upper bound for the diagonal loops. Each
            ' diagonal stops earlier, at the grid's edge.
            If iRows > iCols Then
                iMoveAcross = iRows
            Else
                iMoveAcross = iCols
            End If

            ' Set the grid OVERLAY for WEtoE  and EtoW1
            ' --------------------------------------------------------------------------------------
            iCount = 0
            ' MyGrid cells are in row-major order, so the running index iCount walks them row by
            ' row: row r holds cells r * iCols to r * iCols + iCols - 1.
            For Each objRow In MyGrid.Rows
                objRow2 = New CRow

                For Each objColumn In MyGrid.Columns
                    objLabel = New CLabel

                    ' Copy over the cell from the MyGrid
                    ' --------------------------------------------------------------------------
                    objLabel = MyGrid.Cells.Item(iCount).Labels(0)
                    ' BaseIndex is copied onto the label so that a position in a line can be
                    ' mapped back to a WordSearchTable cell.
                    objLabel.BaseIndex = MyGrid.Cells.Item(iCount).BaseIndex
                    objRow2.Labels.Add(objLabel)

                    ' Increment the index
                    ' --------------------------------------------------------------------------
                    iCount += 1

                Next

                ' Column 6: each row read west to east.
                GridOverlay.Columns.Item(6).Rows.Add(objRow2)
            Next

            '===============================================================================
            ' *****************WEtoE1 ************************************
            ' --------------------------------------------------------------------------------------
            For Each objRow In GridOverlay.Columns.Item(6).Rows
                objRow2 = New CRow
                ' Each reversed line reads an existing line from its last label to its first. A
                ' reversed column must therefore be built after the column it mirrors.
                ii = objRow.Labels.Count - 1
                For Each objLabel In objRow.Labels
                    Dim objLabel2 As CLabel = New CLabel

                    ' Copy over the cell from the MyGrid
                    ' --------------------------------------------------------------------------
                    objLabel2 = objRow.Labels.Item(ii)
                    objLabel2.BaseIndex = objRow.Labels.Item(ii).BaseIndex
                    objRow2.Labels.Add(objLabel2)

                    ' Increment the index
                    ' --------------------------------------------------------------------------
                    ii -= 1

                Next
                ' Column 2: each row read east to west.
                GridOverlay.Columns.Item(2).Rows.Add(objRow2)
            Next
            '===============================================================================
            ' *****************WEtoE2 ************************************
            ' --------------------------------------------------------------------------------------
            For Each objColumn In MyGrid.Columns
                ' Build row by row
                iCount = objColumn.Index
                ' For grid column c, the index starts at c and steps by iCols, reading the column
                ' top to bottom. With 4 columns, column 1 reads cells 1, 5, 9 and so on.
                objRow2 = New CRow
                For Each objRow In MyGrid.Rows
                    Dim objLabel2 As CLabel = New CLabel

                    objLabel2 = MyGrid.Cells.Item(iCount).Labels(0)
                    objLabel2.BaseIndex = MyGrid.Cells.Item(iCount).BaseIndex

                    objRow2.Labels.Add(objLabel2)
                    iCount += iCols
                Next
                ' Column 0: each grid column read north to south.
                GridOverlay.Columns.Item(0).Rows.Add(objRow2)
            Next
            '===============================================================================
            ' *****************WEtoE2 ************************************
            ' --------------------------------------------------------------------------------------
            For Each objRow In GridOverlay.Columns.Item(0).Rows
                objRow2 = New CRow
                ii = objRow.Labels.Count - 1
                For Each objLabel In objRow.Labels
                    Dim objLabel2 As CLabel = New CLabel
                    ' Copy over the cell from the MyGrid
                    ' --------------------------------------------------------------------------
                    objLabel2 = objRow.Labels.Item(ii)
                    objLabel2.BaseIndex = objRow.Labels.Item(ii).BaseIndex
                    objRow2.Labels.Add(objLabel2)

                    ' Increment the index
                    ' --------------------------------------------------------------------------
                    ii -= 1

                Next
                ' Column 4: each grid column read south to north.
                GridOverlay.Columns.Item(4).Rows.Add(objRow2)
            Next

            '===============================================================================

            ' *****************WEtoE4 ************************************
            ' --------------------------------------------------------------------------------------
            For i = iRows - 1 To 0 Step -1
                ' First half of column 7. Diagonals start on the left edge, from the bottom row up
                ' to row 0, and step one row down and one column right (index + iCols + 1) until
                ' either edge is passed.
                objRow2 = New CRow
                ii = i
                iI2 = 0
                iCount = ii * iCols
                For iii = 0 To iMoveAcross - 1
                    Dim objLabel2 As CLabel = New CLabel

                    ' Copy over the cell from the MyGrid
                    ' --------------------------------------------------------------------------
                    objLabel2 = MyGrid.Cells.Item(iCount).Labels(0)
                    objLabel2.BaseIndex = MyGrid.Cells.Item(iCount).BaseIndex
                    objRow2.Labels.Add(objLabel2)

                    ' Increment the index
                    ' --------------------------------------------------------------------------
                    iI2 += 1
                    ii += 1
                    iCount += (1 + iCols)

                    ' The edge tests come after the step, so the cell just copied is the
                    ' diagonal's last one. In a 3 by 3 grid, the start at row 2 yields one cell,
                    ' row 1 two cells and row 0 three.
                    If ii > iRows - 1 Then
                        Exit For
                    End If

                    If iI2 > iCols - 1 Then
                        Exit For
                    End If

                Next
                GridOverlay.Columns.Item(7).Rows.Add(objRow2)
            Next
            '=================================================================
            For i = 1 To iCols - 1
                ' Second half of column 7: diagonals starting on the top row at column 1 onward.
                ' Together with the first half this gives iRows + iCols - 1 diagonals, 5 for a 3
                ' by 3 grid, listed from the bottom-left corner to the top-right corner.
                objRow2 = New CRow
                ii = 0
                iI2 = i
                iCount = iI2
                For iii = 0 To iMoveAcross - 1
                    Dim objLabel2 As CLabel = New CLabel

                    ' Copy over the cell from the MyGrid
                    ' --------------------------------------------------------------------------
                    objLabel2 = MyGrid.Cells.Item(iCount).Labels(0)
                    objLabel2.BaseIndex = MyGrid.Cells.Item(iCount).BaseIndex
                    objRow2.Labels.Add(objLabel2)

                    ' Increment the index
                    ' --------------------------------------------------------------------------
                    iI2 += 1
                    ii += 1
                    iCount += (1 + iCols)

                    If iI2 > iCols - 1 Then
                        Exit For
                    End If

                    If ii > iRows - 1 Then
                        Exit For
                    End If

                Next
                GridOverlay.Columns.Item(7).Rows.Add(objRow2)
            Next
            '=========================================================
            For Each objRow In GridOverlay.Columns.Item(7).Rows
                objRow2 = New CRow
                ii = objRow.Labels.Count - 1
                For Each objLabel In objRow.Labels
                    Dim objLabel2 As CLabel = New CLabel
                    ' Copy over the cell from the MyGrid
                    ' --------------------------------------------------------------------------
                    objLabel2 = objRow.Labels.Item(ii)
                    objLabel2.BaseIndex = objRow.Labels.Item(ii).BaseIndex

                    objRow2.Labels.Add(objLabel2)
                    ' Increment the index
                    ' --------------------------------------------------------------------------
                    ii -= 1
                Next
                ' Column 3: the down-right diagonals reversed, read up and to the left.
                GridOverlay.Columns.Item(3).Rows.Add(objRow2)
            Next

            '===============================================================================
            ' *****************WEtoEsW************************************
            ' --------------------------------------------------------------------------------------
            For i = 0 To iRows - 1
                ' First half of column 5. Diagonals start on the left edge at each row from the
                ' top, and step one row up and one column right (index + 1 - iCols) until row 0 or
                ' the last column is passed.
                objRow2 = New CRow
                ii = i
                iI2 = 0
                iCount = ii * iCols
                For iii = 0 To iMoveAcross - 1
                    Dim objLabel2 As CLabel = New CLabel

                    ' Copy over the cell from the MyGrid
                    ' --------------------------------------------------------------------------
                    objLabel2 = MyGrid.Cells.Item(iCount).Labels(0)
                    objLabel2.BaseIndex = MyGrid.Cells.Item(iCount).BaseIndex
                    objRow2.Labels.Add(objLabel2)

                    ' Increment the index
                    ' --------------------------------------------------------------------------
                    iI2 += 1
                    ii -= 1
                    iCount += (1 - iCols)

                    ' A diagonal starting at row 0 holds only its first cell. One starting at row
                    ' 2 of a 3 by 3 grid runs through rows 2, 1 and 0.
                    If ii < 0 Then
                        Exit For
                    End If
                    If iI2 > iCols - 1 Then
                        Exit For
                    End If

                Next

                GridOverlay.Columns.Item(5).Rows.Add(objRow2)
            Next
            '===============================================================
            ii = 1
            For i = 1 To iCols - 1
                objRow2 = New CRow
                iI2 = iRows - 1
                ii = i
                ' The start index is the bottom row times iCols plus the column. In a 3 by 3 grid,
                ' column 1 starts at 7 and then steps to 5, and the next step passes the last
                ' column.
                iCount = iI2 * iCols + ii
                For iii = 0 To iMoveAcross - 1
                    Dim objLabel2 As CLabel = New CLabel

                    ' Copy over the cell from the MyGrid
                    ' --------------------------------------------------------------------------
                    objLabel2 = MyGrid.Cells.Item(iCount).Labels(0)
                    objLabel2.BaseIndex = MyGrid.Cells.Item(iCount).BaseIndex
                    objRow2.Labels.Add(objLabel2)

                    ' Increment the index
                    ' --------------------------------------------------------------------------
                    ii += 1
                    iI2 -= 1
                    iCount += (1 - iCols)

                    If ii > iCols - 1 Then
                        Exit For
                    End If
                    If iI2 < 0 Then
                        Exit For
                    End If
                Next

                ' Second half of column 5: diagonals starting on the bottom row at column 1
                ' onward.
                GridOverlay.Columns.Item(5).Rows.Add(objRow2)
            Next

            '-----------------------------------------
            For Each objRow In GridOverlay.Columns.Item(5).Rows
                objRow2 = New CRow
                ii = objRow.Labels.Count - 1
                For Each objLabel In objRow.Labels
                    Dim objLabel2 As CLabel = New CLabel
                    ' Copy over the cell from the MyGrid
                    ' --------------------------------------------------------------------------
                    objLabel2 = objRow.Labels.Item(ii)
                    objLabel2.BaseIndex = objRow.Labels.Item(ii).BaseIndex
                    objRow2.Labels.Add(objLabel2)
                    ' Increment the index
                    ' --------------------------------------------------------------------------
                    ii -= 1
                Next
                ' Column 1: the up-right diagonals reversed, read down and to the left.
                GridOverlay.Columns.Item(1).Rows.Add(objRow2)
            Next
            '===============================================================================

        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try

    End Sub

    ' _____________________________________________________________________________________________
    ' GetFormattingProperties()
    ' _____________________________________________________________________________________________
    Public Sub GetFormattingProperties()

        Try

            Dim objCell As CCell
            Dim objCapsule As CCapsule
            Dim objRectangle As CRectangle

            ' Runs over every WordSearchTable cell, coordinate cells included. Each label's Text
            ' is rebuilt from OriginalTextCase through GetTextCase, so switching ActivityTextCase
            ' back and forth keeps the letters as placed. Coordinate texts are written by
            ' ActivityLayout, which every caller runs after this method.
            For Each objCell In WordSearchTable.Cells

                ' Reset the text                    
                objCell.Labels(0).Text = MUtilities.GetTextCase(objCell.Labels(0).OriginalTextCase, General.ActivityTextCase)

                ' Centred within the label rectangle, which ActivityLayout makes equal to the
                ' cell.
                objCell.Labels(0).DrawInRectangle = True
                objCell.Labels(0).Format.Alignment = StringAlignment.Center
                objCell.Labels(0).Format.LineAlignment = StringAlignment.Center
                objCell.Borders.Color = Grid.GridLines.MyGridlineColor
                objCell.Borders.Width = Grid.GridLines.GridLineWidth
                ' "Yes" shows every cell's borders and "Border Only" shows only the frame
                ' rectangle below. Any other value shows neither.
                If Grid.GridLines.GridLinesVisible = "Yes" Then
                    objCell.Borders.Visible = True
                Else
                    objCell.Borders.Visible = False
                End If
                ' Fonts follow the cell's key: "grid" cells use the activity font and colour, and
                ' "coordinate" cells use the coordinates font and colour.
                If objCell.Key = "grid" Then
                    objCell.Labels(0).FontColor = General.MyActivityTextColor
                    objCell.Labels(0).Font = General.MyActivityFont
                End If
                If objCell.Key = "coordinate" Then
                    objCell.Labels(0).FontColor = Coordinates.MyCoordinatesColor
                    objCell.Labels(0).Font = Coordinates.MyCoordinatesFont
                End If


            Next

            ' Capsules take their colour, width and style from the General group. Draw handles the
            ' styles "Capsules" and "Lines", and only when answers are shown.
            For Each objCapsule In WordSearchTable.Capsules
                objCapsule.Visible = True
                objCapsule.Color = General.MyAnswerColor
                objCapsule.LineWidth = General.AnswerLineWidth
                objCapsule.Style = General.AnswerStyle
            Next

            For Each objRectangle In WordSearchTable.Rectangles

                ' Change the appearance of the rectangle
                ' --------------------------------------------------------------------------------------
                If Grid.GridLines.GridLinesVisible = "Border Only" Then
                    ' The frame is shown only for "Border Only", using the grid line colour and
                    ' width.
                    objRectangle.Visible = True
                Else
                    objRectangle.Visible = False
                End If
                objRectangle.Color = Grid.GridLines.MyGridlineColor
                objRectangle.LineWidth = Grid.GridLines.GridLineWidth


            Next

        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try

    End Sub

    ' _____________________________________________________________________________________________
    ' GenerateActivityData()
    ' _____________________________________________________________________________________________
    Public Sub GenerateActivityData()

        ' Fills the grid for Generate. It makes up to 100 full attempts, each placing every
        ' working word, in an order given by random numbers, along overlay lines. It stops at the
        ' first attempt that leaves UnplacedWordList empty, and the last attempt's letters and
        ' capsules are kept. The remaining cells then get random characters, and each WordList
        ' item's Placed flag is copied from that attempt.
        Try

            Dim i As Integer = 0
            Dim ii As Integer = 0
            Dim iii As Integer = 0
            Dim iiii As Integer = 0
            Dim [iS] As Integer = 0
            Dim iK As Integer = 0
            Dim iC As Integer = 0
            Dim iStart As Integer = 0
            Dim iChoice As Integer = 0
            Dim iRowsAvailable As Integer = 0
            Dim iRowNumber As Integer = 0
            Dim iOWordMaxChars As Integer = 0
            Dim iActualCharIndex As Integer = 0
            Dim iMaxCharIndex As Integer = 0
            Dim strModifiedWord As String = ""
            Dim iWordMaxChars As Integer = 0
            Dim strAnswer As String = ""
            Dim blnConcatenate As Boolean = False
            Dim blnFound As Boolean = False
            Dim blnCompleted As Boolean = False
            Dim iRow As Integer = 0
            Dim iBigI As Integer = 0

            ' Characters removed when Concatenate is on: space, hyphen, apostrophe, full stop,
            ' comma and the typographic apostrophe.
            Dim carrCharsToRemove() As Char = {" "c, "-"c, "'"c, "."c, ","c, "’"c}
            ' Characters turned into spaces when Concatenate is off. The space itself is not
            ' listed here because it already is one.
            Dim carrCharsToReplace() As Char = {"-"c, "'"c, "."c, ","c, "’"c}
            Dim objWordList As CWordList
            Dim objActWordItem As CWordItem
            Dim objWordItem As CWordItem
            Dim objClueItem As CWordItem
            Dim objRndNum As CRandomGenerator
            Dim aintRndNums() As Integer
            Dim strLangScript As String = String.Empty
            Dim aStrLangScript() As String
            Dim strRandomLetter As String = String.Empty

            Dim objRow As CRow
            Dim objTable As CTable
            Dim objCell As CCell
            Dim objCellBefore As CCell
            Dim objCellAfter As CCell
            Dim objCapsule As CCapsule
            Dim objWordSearchPuzzle As CCapsule
            Dim objPage As CPage
            Dim objColumn As CColumn
            Dim objLabel As CLabel

            Try

                ' Initialize starting values
                ' ____________________________________________________________________________________
                iBigI = 0
                i = 0
                ii = 0
                iiii = 0
                iii = 0
                iOWordMaxChars = 0
                strAnswer = ""
                blnConcatenate = False
                objTable = New CTable

                ' Initialize starting values
                ' ____________________________________________________________________________________
                [iS] = 0
                iK = 0
                iC = 0
                iRow = 0
                iStart = 0
                iChoice = 0
                iRowsAvailable = 0
                iRowNumber = 0
                iActualCharIndex = 0
                iWordMaxChars = 0
                strAnswer = ""
                strModifiedWord = ""
                iMaxCharIndex = 0
                blnFound = False
                blnCompleted = False
                blnConcatenate = False

                ' Initialize starting values
                ' ____________________________________________________________________________________
                objWordList = New CWordList

                ' Loop through to make the word search
                ' __________________________________________________________________________________________
                For iiii = 0 To 99
                    ' One progress step per attempt. When an attempt after the first finds every
                    ' word placed, the bar is advanced by 100 - iiii more, so this method always
                    ' adds 100 or 101 steps.
                    IncrementProgressBar(1)

                    ' The success test is skipped on the first pass because UnplacedWordList has
                    ' not yet been filled in this call. It runs at the start of the next pass,
                    ' before anything is cleared, so the successful layout is the one kept.
                    If iiii <> 0 Then
                        If UnplacedWordList.Count = 0 Then
                            IncrementProgressBar(100 - iiii)
                            Exit For
                        End If
                    End If

                    ' Each attempt starts from scratch: the unplaced list, the word list, the
                    ' capsules and the MyGrid letters are all cleared below.
                    UnplacedWordList.Clear()

                    ' Clear the word list
                    ' ------------------------------------------------------------------------------
                    objWordList.Clear()

                    ' Load this list from the working word list
                    ' ------------------------------------------------------------------------------
                    Randomize()
                    ' Randomize reseeds Rnd from the timer. aintRndNums is sized to the word count
                    ' and filled by CRandomGenerator, and its entries are used as indexes into
                    ' WorkingWordList, setting the order in which words are tried.
                    objRndNum = New CRandomGenerator
                    ReDim aintRndNums(WorkingWordList.Count - 1)
                    objRndNum.RandomNumbers(aintRndNums)
                    ' Read on every attempt, so each attempt uses the setting current at that
                    ' moment.
                    blnConcatenate = GetBooleanFromYesNo(General.Concatenate)

                    For i = 0 To WorkingWordList.Count - 1
                        objWordItem = New CWordItem
                        objWordItem.WordNumber = WorkingWordList.Item(aintRndNums(i)).WordNumber
                        objWordItem.Clue = WorkingWordList.Item(aintRndNums(i)).Clue

                        ' With Concatenate, "ice-cream cone" becomes "icecreamcone". Word keeps
                        ' the original text for lists and messages; only ModifiedWord is placed in
                        ' the grid.
                        If blnConcatenate Then ' Remove spaces and special characters
                            objWordItem.Word = WorkingWordList.Item(aintRndNums(i)).Word
                            strAnswer = WorkingWordList.Item(aintRndNums(i)).Word
                            While strAnswer.IndexOfAny(carrCharsToRemove) >= 0
                                strAnswer = strAnswer.Remove(strAnswer.IndexOfAny(carrCharsToRemove), 1)
                            End While

                        Else ' Replace special characters with spaces
                            objWordItem.Word = WorkingWordList.Item(aintRndNums(i)).Word
                            strAnswer = WorkingWordList.Item(aintRndNums(i)).Word
                            ' Otherwise each listed character becomes a space, so "rock'n'roll"
                            ' becomes "rock n roll". Replace swaps every occurrence of the
                            ' character found, and the loop repeats until none remain.
                            While strAnswer.IndexOfAny(carrCharsToReplace) >= 0
                                strAnswer = strAnswer.Replace(strAnswer.Chars(strAnswer.IndexOfAny(carrCharsToReplace)), " ")
                            End While
                        End If

                        ' A space in ModifiedWord is written into its cell like a letter. The fill
                        ' step treats a cell whose text trims to nothing as empty, so that cell
                        ' later receives a random character.
                        objWordItem.ModifiedWord = strAnswer
                        objWordList.Add(objWordItem)
                        ' Every word starts in UnplacedWordList and is removed from it once
                        ' placed.
                        UnplacedWordList.Add(objWordItem)
                    Next

                    ' Remove the previous capsules
                    ' ------------------------------------------------------------------------------
                    WordSearchTable.Capsules.Clear()

                    ' Remove the answers from the elements
                    ' ----------------------------------------------------------------------------------
                    For Each objCell In MyGrid.Cells

                        ' Clearing through MyGrid leaves coordinate cells untouched. Blank cells
                        ' are cleared too, but placement and the fill skip them.
                        objCell.Labels(0).Text = String.Empty

                    Next

                    ' Load the word search labels with the answers
                    ' ----------------------------------------------------------------------------------
                    ' Set defaults
                    Dim oLBox As New ListBox

                    ' Place each word
                    ' __________________________________________________________________________________________
                    For iii = 0 To objWordList.Count - 1

                        ' Get the maximum number of characters in the word
                        ' --------------------------------------------------------------------------------------
                        strAnswer = objWordList.Item(iii).ModifiedWord
                        ' Length includes any spaces, so "rock n roll" needs 11 cells.
                        iWordMaxChars = strAnswer.Length

                        ' Set the directional choices and find how many directions we have
                        Dim iDirect As Integer
                        oLBox.Items.Clear()

                        ' Direction numbers match GridOverlay columns: 0 north to south, 1
                        ' north-east to south-west, 2 east to west, 3 south-east to north-west, 4
                        ' south to north, 5 south-west to north-east, 6 west to east, 7 north-west
                        ' to south-east. The list box holds only the numbers of directions set to
                        ' "Yes".
                        If SearchDirections.SearchNtoS = "Yes" Then
                            iDirect = 0
                            oLBox.Items.Add(iDirect)
                        End If
                        If SearchDirections.SearchNEtoSW = "Yes" Then
                            iDirect = 1
                            oLBox.Items.Add(iDirect)
                        End If
                        If SearchDirections.SearchEtoW = "Yes" Then
                            iDirect = 2
                            oLBox.Items.Add(iDirect)
                        End If
                        If SearchDirections.SearchSEtoNW = "Yes" Then
                            iDirect = 3
                            oLBox.Items.Add(iDirect)
                        End If
                        If SearchDirections.SearchStoN = "Yes" Then
                            iDirect = 4
                            oLBox.Items.Add(iDirect)
                        End If
                        If SearchDirections.SearchSWtoNE = "Yes" Then
                            iDirect = 5
                            oLBox.Items.Add(iDirect)
                        End If
                        If SearchDirections.SearchWtoE = "Yes" Then
                            iDirect = 6
                            oLBox.Items.Add(iDirect)
                        End If
                        If SearchDirections.SearchNWtoSE = "Yes" Then
                            iDirect = 7
                            oLBox.Items.Add(iDirect)
                        End If

                        ' See if word placed
                        blnCompleted = False

                        ' Skip if there are no directions to search
                        If oLBox.Items.Count < 1 Then GoTo NextStep

                        ' Rnd is reseeded from the timer before each word's tries. When no
                        ' direction is enabled, the GoTo just above leaves all loops at once and
                        ' goes straight to the fill, leaving the words unplaced.
                        Randomize()

                        ' Try this thing 17 times
                        For i = 0 To 17
                            'If you succeed, mark it succesful and get outta Dodge
                            If blnCompleted Then
                                ' Success is recorded at the top of the next pass, so a word
                                ' placed on pass 16 is still recorded on pass 17, before the exit
                                ' test below. The first entry found from the end with the same
                                ' WordNumber is removed from UnplacedWordList.
                                objWordList.Item(iii).Placed = True
                                For ii = UnplacedWordList.Count - 1 To 0 Step -1
                                    If UnplacedWordList.Item(ii).WordNumber = objWordList.Item(iii).WordNumber Then
                                        UnplacedWordList.Remove(ii)
                                        Exit For
                                    End If
                                Next
                                Exit For
                            End If
                            ' Passes 0 to 16 each pick a direction, so a word gets at most 17
                            ' directions times 21 lines, 357 tries per attempt. Pass 17 only
                            ' records success.
                            If i = 17 Then Exit For

                            ' A uniform index into the enabled directions: with three enabled it
                            ' is 0, 1 or 2. The overlay column chosen from it just below stays
                            ' fixed for the next 21 line tries.
                            [iS] = CInt(Int(oLBox.Items.Count * Rnd()))

                            'Pick a direction
                            objColumn = GridOverlay.Columns(CInt(oLBox.Items([iS])))

                            ' Up to 21 random lines in the chosen direction. After a success, the
                            ' next pass exits at once.
                            For ii = 0 To 20
                                If blnCompleted Then Exit For

                                'How many rows do we have?
                                iRowsAvailable = objColumn.Rows.Count

                                'pick a row
                                iRowNumber = CInt(Int(iRowsAvailable * Rnd()))
                                ' Every line in the direction is equally likely, including
                                ' one-cell corner diagonals, which the length test then rejects.
                                objRow = objColumn.Rows.Item(iRowNumber)

                                ' A line shorter than the word is skipped without further checks.
                                If iWordMaxChars > objRow.Labels.Count Then
                                    Continue For
                                End If

                                'Pick a spot in that row
                                iMaxCharIndex = objRow.Labels.Count
                                ' The start position is uniform over every position where the word
                                ' fits. A 10-cell line and a 4-letter word give starts 0 to 6, and
                                ' the end index is start + 3.
                                iOWordMaxChars = CInt(Int(((iMaxCharIndex - iWordMaxChars) + 1) * Rnd()))
                                iActualCharIndex = iOWordMaxChars + (iWordMaxChars - 1)

                                'Try to place it here
                                'Test for blank slots
                                iC = 0
                                ' Any blank label in the span rejects this position.
                                For iK = iOWordMaxChars To iActualCharIndex
                                    If objRow.Labels.Item(iK).Blank Then
                                        GoTo NextTry
                                    End If
                                Next
                                'Check for space
                                iC = 0
                                ' An occupied label is accepted only if it already holds the same
                                ' character, which is how words cross. iC tracks the position in
                                ' the word alongside iK.
                                For iK = iOWordMaxChars To iActualCharIndex
                                    If objRow.Labels.Item(iK).Text <> String.Empty Then
                                        If objRow.Labels.Item(iK).Text <> strAnswer.Chars(iC) Then
                                            GoTo NextTry
                                        End If
                                    End If
                                    iC = iC + 1
                                Next
                                'Place word if no space issues

                                iC = 0

                                ' Text and OriginalTextCase are set together so
                                ' GetFormattingProperties can change the case later.
                                objCapsule = New CCapsule
                                For iK = iOWordMaxChars To iActualCharIndex ' max character
                                    objRow.Labels.Item(iK).Text = strAnswer.Chars(iC)
                                    objRow.Labels.Item(iK).OriginalTextCase = strAnswer.Chars(iC)
                                    ' The capsule stores the WordSearchTable positions of the
                                    ' first and last letters, taken from BaseIndex. ActivityLayout
                                    ' turns them into coordinates. Direction is the overlay column
                                    ' index, saved and reloaded with the capsule.
                                    If iK = iOWordMaxChars Then objCapsule.CellStart = objRow.Labels.Item(iK).BaseIndex
                                    If iK = iActualCharIndex Then objCapsule.CellEnd = objRow.Labels.Item(iK).BaseIndex
                                    iC = iC + 1
                                Next
                                objCapsule.Direction = objColumn.Index
                                WordSearchTable.Capsules.Add(objCapsule)
                                ' blnCompleted makes the next inner pass exit and the next outer
                                ' pass record the word.
                                blnCompleted = True
' Rejected spans jump here to try another random line. The GoTo leaves the inner letter loop but
' stays inside the line loop.
NextTry:

                            Next

                        Next

                    Next

                Next

                ' Fill in the rest
                ' __________________________________________________________________________________________
NextStep:

                ' The fill draws from the characters of the application's language script setting,
                ' with each character equally likely for each cell.
                Dim Lang As String = MStart.Workspace.AppSettings.LangScript
                Dim LangArray As Char() = Lang.ToCharArray()

                ' Blank labels stay empty. Every other label whose text trims to nothing gets one
                ' character.
                For Each objCell In MyGrid.Cells
                    If objCell.Labels(0).Blank = True Then Continue For
                    If objCell.Labels(0).Text.Trim = String.Empty Then
                        iActualCharIndex = CInt(Int((LangArray.Length) * Rnd()))
                        strLangScript = LangArray(iActualCharIndex).ToString
                        objCell.Labels(0).Text = strLangScript
                        objCell.Labels(0).OriginalTextCase = strLangScript
                    End If
                Next

                ' Every WordList item is first marked not placed, then given the Placed value of
                ' the same WordNumber from the last attempt. Items not in the working list stay
                ' False.
                For Each objActWordItem In WordList
                    objActWordItem.Placed = False
                    For iii = 0 To objWordList.Count - 1
                        If objWordList.Item(iii).WordNumber = objActWordItem.WordNumber Then
                            objActWordItem.Placed = objWordList.Item(iii).Placed
                            Exit For
                        End If
                    Next
                Next

            Catch ex As Exception
                MExceptionHandler.HandleException(m_strModuleName, ex)
            End Try

        Finally

        End Try

    End Sub

    ' _____________________________________________________________________________________________
    ' ShowUnplacedWords()
    ' _____________________________________________________________________________________________
    Public Sub ShowUnplacedWords()

        Try
            Dim i As Integer = 0
            Dim iCount As Integer = 0
            Dim strWordList As String = String.Empty
            Dim strWordNoun As String = String.Empty

            ' Nothing is shown when every word was placed.
            If UnplacedWordList.Count > 0 Then

                i = 0
                iCount = UnplacedWordList.Count

                ' Make the string of words
                ' __________________________________________________________________________________________
                For i = 0 To UnplacedWordList.Count - 1

                    ' Each unplaced word's original Word text, not its modified form, is listed on
                    ' its own line with a four-space indent.
                    strWordList = strWordList + "    " + UnplacedWordList.Item(i).Word + Chr(13) + Chr(10)

                Next

                If UnplacedWordList.Count = 1 Then
                    strWordNoun = " word"
                Else
                    strWordNoun = " words"
                End If

                ' Show the form
                ' __________________________________________________________________________________________
                MessageBox.Show("The words listed below could not be placed in the word search." + Chr(13) + Chr(10) + _
                    "To place all the words, try generating a new word search layout, " + Chr(13) + Chr(10) + _
                    "add rows and columns to create a larger grid size, or add " + Chr(13) + Chr(10) + _
                    "additional search directions." + _
                    Chr(13) + Chr(10) + Chr(13) + Chr(10) + _
                    strWordList, "Word Search", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            End If

        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try

    End Sub

    ' _____________________________________________________________________________________________
    ' LoadActivitySettings()
    ' _____________________________________________________________________________________________
    Private Sub LoadActivitySettings(ByVal strFilePath As String, ByVal blnLoadSettingsOnly As Boolean)

        ' Reads an activity file written by SaveSpecificProperties. After the base class's common
        ' settings, it collects every Name, Type and Value triple under ActivitySettings and
        ' applies the known names to the property groups. Unless only settings are wanted, it then
        ' reads the word list and the word list file path.
        Try

            Dim objDataItem As CDataItem
            Dim objDataCollection As CDataCollection
            Dim objPropertiesDataCollection As CDataCollection
            Dim objWordListDataCollection As CDataCollection
            Dim objWordItem As CWordItem

            ' Load the common activity settings
            ' __________________________________________________________________________________________
            LoadCommonActivitySettings(strFilePath)

            ' Initialize the properties dataCollection
            ' __________________________________________________________________________________________
            objPropertiesDataCollection = New CDataCollection

            ' Initialize the worksheet manager
            ' __________________________________________________________________________________________
            objDataCollection = New CDataCollection

            ' Initialize the word list data collection
            ' __________________________________________________________________________________________
            objWordListDataCollection = New CDataCollection

            ' Get the properties from the xml file
            ' __________________________________________________________________________________________
            Dim objXPathDocument As XPath.XPathDocument

            Try
                ' If the file cannot be opened or is not well-formed XML, the method returns
                ' quietly, leaving the common settings already applied.
                objXPathDocument = New XPath.XPathDocument(strFilePath)
            Catch ex As Exception
                Exit Sub
            End Try

            Dim objNavigator As XPath.XPathNavigator
            Dim objNodeIterator As XPath.XPathNodeIterator
            Dim objNodeIterator2 As XPath.XPathNodeIterator
            Dim objNodeIterator3 As XPath.XPathNodeIterator
            Dim objNodeIterator4 As XPath.XPathNodeIterator
            Dim objNodeIterator5 As XPath.XPathNodeIterator
            Dim strNode As String
            Dim strData As String
            Dim strValue As String

            ' The properties are stored under the DocumentSettings XPath
            ' __________________________________________________________________________________________
            objNavigator = objXPathDocument.CreateNavigator()

            ' Select all nodes named "Property" and loop through them to get the properties 
            ' One node set must be selected at a time
            ' __________________________________________________________________________________________
            objNodeIterator = objNavigator.SelectDescendants("ActivitySettings", "Schoolhouse Technologies", True)

            ' Reset the MoveNext method to the first match.
            ' __________________________________________________________________________________________
            objNodeIterator.MoveNext()

            ' Set a new node set, the children of the "DocumentSettings" node
            ' --------------------------------------------------------------------------------
            objNodeIterator2 = objNodeIterator.Current.SelectChildren(XPath.XPathNodeType.Element)
            ' Property elements are the children of ActivitySettings. Name, Type and Value are
            ' recognised at three depths below each Property, so groups saved as nested properties
            ' are flattened into one list; anything deeper is not read.
            While objNodeIterator2.MoveNext()

                ' Process the selected tree
                ' --------------------------------------------------------------------------------
                objNodeIterator3 = objNodeIterator2.Current.SelectChildren(XPath.XPathNodeType.Element)

                While objNodeIterator3.MoveNext()

                    ' Process the selected tree
                    ' --------------------------------------------------------------------------------
                    strNode = objNodeIterator3.Current.Name
                    Select Case strNode
                        ' Order matters: Name creates the item, Type and Value fill the item most
                        ' recently created, and Value adds it to the list. A Value without its own
                        ' Name would reuse and re-add the previous item.
                        Case "Name"
                            objDataItem = New CDataItem
                            objDataItem.ItemA = objNodeIterator3.Current.Value
                        Case "Type"
                            objDataItem.ItemB = objNodeIterator3.Current.Value
                        Case "Value"
                            objDataItem.ItemC = objNodeIterator3.Current.Value
                            objPropertiesDataCollection.Add(objDataItem)
                    End Select

                    ' The same Name, Type and Value reading, one level down, for groups nested
                    ' inside a Property.
                    objNodeIterator4 = objNodeIterator3.Current.SelectChildren(XPath.XPathNodeType.Element)

                    While objNodeIterator4.MoveNext()

                        ' Process the selected tree
                        ' --------------------------------------------------------------------------------
                        strData = objNodeIterator4.Current.Name
                        Select Case strData
                            Case "Name"
                                objDataItem = New CDataItem
                                objDataItem.ItemA = objNodeIterator4.Current.Value
                            Case "Type"
                                objDataItem.ItemB = objNodeIterator4.Current.Value
                            Case "Value"
                                objDataItem.ItemC = objNodeIterator4.Current.Value
                                objPropertiesDataCollection.Add(objDataItem)
                        End Select

                        objNodeIterator5 = objNodeIterator4.Current.SelectChildren(XPath.XPathNodeType.Element)

                        While objNodeIterator5.MoveNext()

                            ' Process the selected tree
                            ' --------------------------------------------------------------------------------
                            strValue = objNodeIterator5.Current.Name
                            Select Case strValue
                                Case "Name"
                                    objDataItem = New CDataItem
                                    objDataItem.ItemA = objNodeIterator5.Current.Value
                                Case "Type"
                                    objDataItem.ItemB = objNodeIterator5.Current.Value
                                Case "Value"
                                    objDataItem.ItemC = objNodeIterator5.Current.Value
                                    objPropertiesDataCollection.Add(objDataItem)
                            End Select

                        End While

                    End While

                End While

            End While

            ' Now put the properties in the right place
            ' __________________________________________________________________________________________
            Dim MyFont As Font

            ' LoadingProperties stays True while values are assigned, so handlers in this class
            ' that test it, such as ChangeSquareSize, ignore these changes.
            LoadingProperties = True

            ' Items are applied in file order, so a name that appears twice takes its later value.
            ' Unknown names fall to Case Else and are ignored.
            For Each objDataItem In objPropertiesDataCollection
                strData = objDataItem.ItemA

                Select Case strData
                    Case "ActivityTextColor"
                        ' Each assignment has its own Try with an empty Catch, so one bad value is
                        ' skipped and the rest still load. Colour and font texts pass through
                        ' GetShortColorString and GetShortFontString first.
                        Try
                            General.ActivityTextColor = GetShortColorString(objDataItem.ItemC)
                        Catch ex As Exception
                        End Try
                    Case "ActivityFont"
                        Try
                            General.ActivityFont = GetShortFontString(objDataItem.ItemC)
                        Catch ex As Exception
                        End Try
                    Case "ActivityTextCase"
                        Try
                            General.ActivityTextCase = objDataItem.ItemC
                        Catch ex As Exception
                        End Try
                    Case "ActivityMaximumWords"
                        Try
                            General.ActivityMaximumWords = objDataItem.ItemC
                        Catch ex As Exception
                        End Try
                    Case "Concatenate"
                        ' This assignment has no local Try, so a failure here goes to the outer
                        ' handler and the remaining items are not applied. LoadingProperties then
                        ' also stays True.
                        General.Concatenate = objDataItem.ItemC
                    Case "AnswerColor"
                        Try
                            General.AnswerColor = GetShortColorString(objDataItem.ItemC)
                        Catch ex As Exception
                        End Try
                    Case "AnswerLineWidth"
                        Try
                            General.AnswerLineWidth = objDataItem.ItemC
                        Catch ex As Exception
                        End Try
                    Case "AnswerStyle"
                        Try
                            General.AnswerStyle = objDataItem.ItemC
                        Catch ex As Exception
                        End Try

                    Case "BadWordCheck"
                        Try
                            BadWordChecker.BadWordCheck = objDataItem.ItemC
                        Catch ex As Exception
                        End Try

                    Case "CoordinatesVisible"
                        Try
                            Coordinates.CoordinatesVisible = objDataItem.ItemC
                        Catch ex As Exception
                        End Try
                    Case "CoordinatesColor"
                        Try
                            Coordinates.CoordinatesColor = GetShortColorString(objDataItem.ItemC)
                        Catch ex As Exception
                        End Try
                    Case "CoordinatesFont"
                        Try
                            Coordinates.CoordinatesFont = GetShortFontString(objDataItem.ItemC)
                        Catch ex As Exception
                        End Try

                    ' Either key name sets GridLinesVisible.
                    Case "GridVisible", "GridLinesVisible"
                        Try
                            Grid.GridLines.GridLinesVisible = objDataItem.ItemC
                        Catch ex As Exception
                        End Try
                    Case "GridLineColor"
                        Try
                            Grid.GridLines.GridLineColor = GetShortColorString(objDataItem.ItemC)
                        Catch ex As Exception
                        End Try
                    Case "GridLineWidth"
                        Try
                            Grid.GridLines.GridLineWidth = objDataItem.ItemC
                        Catch ex As Exception
                        End Try
                    Case "GridColumns"
                        Try
                            Grid.GridColumns = objDataItem.ItemC
                        Catch ex As Exception
                        End Try
                    Case "GridRows"
                        Try
                            Grid.GridRows = objDataItem.ItemC
                        Catch ex As Exception
                        End Try
                    Case "GridShapes"
                        Try
                            Grid.GridShapes = objDataItem.ItemC
                        Catch ex As Exception
                        End Try
                    Case "GridSquareSize"
                        Try
                            Grid.GridSquareSize = objDataItem.ItemC
                        Catch ex As Exception
                        End Try

                    Case "CluesVisible"
                        Try
                            Clues.CluesVisible = objDataItem.ItemC
                        Catch ex As Exception
                        End Try
                    Case "CluesColor"
                        Try
                            Clues.CluesColor = GetShortColorString(objDataItem.ItemC)
                        Catch ex As Exception
                        End Try
                    Case "CluesFont"
                        Try
                            Clues.CluesFont = GetShortFontString(objDataItem.ItemC)
                        Catch ex As Exception
                        End Try

                    Case "SearchNtoS"
                        Try
                            SearchDirections.SearchNtoS = objDataItem.ItemC
                        Catch ex As Exception
                        End Try
                    Case "SearchStoN"
                        Try
                            SearchDirections.SearchStoN = objDataItem.ItemC
                        Catch ex As Exception
                        End Try
                    Case "SearchWtoE"
                        Try
                            SearchDirections.SearchWtoE = objDataItem.ItemC
                        Catch ex As Exception
                        End Try
                    Case "SearchEtoW"
                        Try
                            SearchDirections.SearchEtoW = objDataItem.ItemC
                        Catch ex As Exception
                        End Try
                    Case "SearchNWtoSE"
                        Try
                            SearchDirections.SearchNWtoSE = objDataItem.ItemC
                        Catch ex As Exception
                        End Try
                    Case "SearchNEtoSW"
                        Try
                            SearchDirections.SearchNEtoSW = objDataItem.ItemC
                        Catch ex As Exception
                        End Try
                    Case "SearchSWtoNE"
                        Try
                            SearchDirections.SearchSWtoNE = objDataItem.ItemC
                        Catch ex As Exception
                        End Try
                    Case "SearchSEtoNW"
                        Try
                            SearchDirections.SearchSEtoNW = objDataItem.ItemC
                        Catch ex As Exception
                        End Try

                    Case "WordBankFont"
                        Try
                            WordBank.WordBankFont = GetShortFontString(objDataItem.ItemC)
                        Catch ex As Exception
                        End Try
                    Case "WordBankColor"
                        Try
                            WordBank.WordBankColor = GetShortColorString(objDataItem.ItemC)
                        Catch ex As Exception
                        End Try
                    Case "WordBankVisible"
                        Try
                            WordBank.WordBankVisible = objDataItem.ItemC
                        Catch ex As Exception
                        End Try
                    Case "WordBankNumbered"
                        Try
                            WordBank.WordBankNumbered = objDataItem.ItemC
                        Catch ex As Exception
                        End Try
                    Case "WordBankTextCase"
                        Try
                            WordBank.WordBankTextCase = objDataItem.ItemC
                        Catch ex As Exception
                        End Try
                    Case "WordBankWordOrder"
                        Try
                            WordBank.WordBankWordOrder = objDataItem.ItemC
                        Catch ex As Exception
                        End Try
                    Case "WordBankColumns"
                        Try
                            WordBank.WordBankColumns = objDataItem.ItemC
                        Catch ex As Exception
                        End Try

                    Case "WordBankBorderVisible"
                        Try
                            WordBank.WBBorder.WordBankBorderVisible = objDataItem.ItemC
                        Catch ex As Exception
                        End Try
                    Case "WordBankBorderColor"
                        Try
                            WordBank.WBBorder.WordBankBorderColor = GetShortColorString(objDataItem.ItemC)
                        Catch ex As Exception
                        End Try
                    Case "WordBankBorderWidth"
                        Try
                            WordBank.WBBorder.WordBankBorderWidth = objDataItem.ItemC
                        Catch ex As Exception
                        End Try
                    Case Else
                End Select

            Next

            ' Lowered before the early exit below, so later edits are handled again.
            LoadingProperties = False

            ' Only Initiate() passes True. The other callers also read the word list and file
            ' path.
            If blnLoadSettingsOnly Then Exit Sub

            ' Select all the nodes called "Word" and make a word list
            objNodeIterator = objNavigator.SelectDescendants("WordList", "Schoolhouse Technologies", True)

            ' Reset the MoveNext method to the first match.
            ' __________________________________________________________________________________________
            objNodeIterator.MoveNext()

            ' Loop through all the nodes
            ' --------------------------------------------------------------------------------
            objNodeIterator2 = objNodeIterator.Current.SelectChildren(XPath.XPathNodeType.Element)
            ' Each child of WordList becomes a new CWordItem with only the fields it contains set.
            ' Items are added to WordList in file order.
            While objNodeIterator2.MoveNext()

                'Create a new list 
                objWordItem = New CWordItem

                ' Process the selected tree
                ' --------------------------------------------------------------------------------
                objNodeIterator3 = objNodeIterator2.Current.SelectChildren(XPath.XPathNodeType.Element)

                While objNodeIterator3.MoveNext()

                    ' Process the selected tree
                    ' --------------------------------------------------------------------------------
                    strData = objNodeIterator3.Current.Name
                    Select Case strData
                        Case "Word"
                            objWordItem.Word = objNodeIterator3.Current.Value
                        Case "Clue"
                            objWordItem.Clue = objNodeIterator3.Current.Value
                        Case "Selected"
                            ' Boolean.Parse accepts "True" or "False" in any case, which matches
                            ' what Boolean.ToString wrote. Any other text throws to the outer
                            ' handler and ends the load, leaving earlier items in WordList and the
                            ' file path unread.
                            objWordItem.Selected = Boolean.Parse(objNodeIterator3.Current.Value)
                        Case "Active"
                            objWordItem.Active = Boolean.Parse(objNodeIterator3.Current.Value)
                        Case "Placed"
                            objWordItem.Placed = Boolean.Parse(objNodeIterator3.Current.Value)
                        Case "WordNumber"
                            ' CInt rounds numeric text and throws on non-numeric text.
                            objWordItem.WordNumber = CInt(objNodeIterator3.Current.Value)
                    End Select

                End While

                ' Finally add the item to the list collection
                ' --------------------------------------------------------------------------------
                WordList.Add(objWordItem)

            End While

            ' Select all the nodes called "WordListFilePath path" and rewrite the path
            ' __________________________________________________________________________________________
            objNodeIterator = objNavigator.SelectDescendants("WordListFilePath", "Schoolhouse Technologies", True)

            ' Reset the MoveNext method to the first match.
            ' __________________________________________________________________________________________
            objNodeIterator.MoveNext()

            'Loop through the properties
            'The properties are isolated according to location in the object
            objNodeIterator2 = objNodeIterator.Current.SelectChildren(XPath.XPathNodeType.Element)
            While objNodeIterator2.MoveNext()
                strNode = objNodeIterator2.Current.Name
                ' Only the FilePath child is read; if there are several, the last one wins.
                If strNode = "FilePath" Then WordListFilePath = objNodeIterator2.Current.Value
            End While

        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try

    End Sub

    ''' <summary>
    ''' Restores cell letters, blank flags and capsules for GenerateFromFile. Cells are found by
    ''' number in WordSearchTable, so CreateActivityElements must already have built a table with
    ''' the same rows, columns and coordinate setting as when it was saved.
    ''' </summary>
    Private Sub GetActivityData()

        Try
            Dim objActivityFilePath As String = String.Empty
            Dim objXPathDocument As XPath.XPathDocument
            Dim objDataItem As CDataItem
            Dim objDataCollection As CDataCollection

            ' Get the path to the root directory that contains the activity settings file
            ' __________________________________________________________________________________________
            If ActivityFilePath = String.Empty Then
                ' A new activity has no file path, so the defaults file is read instead.
                objActivityFilePath = MStart.Workspace.ApplicationDataFolder + "\" + ActivityName.ToLower + ".xml"
            Else
                objActivityFilePath = ActivityFilePath
            End If

            ' See if the file exists.  If not, use the default data
            ' --------------------------------------------------------------------------
            If IO.File.Exists(objActivityFilePath) Then

                ' Get the properties from the xml file
                ' __________________________________________________________________________________________
                Try
                    objXPathDocument = New XPath.XPathDocument(objActivityFilePath)
                Catch ex As Exception
                    ' An unreadable file leaves the freshly built, empty grid as it is.
                    Exit Sub
                End Try

                Dim objNavigator As XPath.XPathNavigator
                Dim objNodeIterator As XPath.XPathNodeIterator
                Dim objNodeIterator2 As XPath.XPathNodeIterator
                Dim objNodeIterator3 As XPath.XPathNodeIterator
                Dim strName As String

                ' The properties are stored under the DocumentSettings XPath
                ' --------------------------------------------------------------------------------
                objNavigator = objXPathDocument.CreateNavigator()

                ' Select all nodes named "Property" and loop through them to get the properties 
                ' One node set must be selected at a time
                ' __________________________________________________________________________________________
                objNodeIterator = objNavigator.SelectDescendants("ActivityData", "Schoolhouse Technologies", True)

                ' Reset the MoveNext method to the first match.
                ' __________________________________________________________________________________________
                objNodeIterator.MoveNext()

                Dim objCell As CCell
                Dim objLabel As CLabel

                ' Set a new node set, the children of the "DocumentSettings" node
                ' --------------------------------------------------------------------------------
                objNodeIterator2 = objNodeIterator.Current.SelectChildren(XPath.XPathNodeType.Element)
                While objNodeIterator2.MoveNext()

                    ' Select the cell
                    ' --------------------------------------------------------------------------------
                    strName = objNodeIterator2.Current.Name.ToString
                    ' Element names are "Cell" followed by the position written by
                    ' SaveSpecificProperties, so "Cell30" yields 30 through Substring(4). A
                    ' position beyond the table throws to the outer handler and stops the restore
                    ' there.
                    objCell = WordSearchTable.Cells(CInt(strName.Substring(4)))

                    ' Process the selected tree
                    ' --------------------------------------------------------------------------------
                    objNodeIterator3 = objNodeIterator2.Current.SelectChildren(XPath.XPathNodeType.Element)
                    While objNodeIterator3.MoveNext()

                        ' Select the label
                        ' --------------------------------------------------------------------------------
                        strName = objNodeIterator3.Current.Name.ToString
                        ' "Label0" yields 0 through Substring(5).
                        objLabel = objCell.Labels(CInt(strName.Substring(5)))

                        ' Get the information pertinant the specified cell
                        ' --------------------------------------------------------------------------------
                        Dim objNodeIterator4 As XPath.XPathNodeIterator
                        objNodeIterator4 = objNodeIterator3.Current.SelectChildren(XPath.XPathNodeType.Element)
                        While objNodeIterator4.MoveNext()

                            ' Process the selected tree
                            ' --------------------------------------------------------------------------------
                            Select Case objNodeIterator4.Current.Name
                                Case "Text"
                                    objLabel.Text = objNodeIterator4.Current.Value
                                Case "Original"
                                    objLabel.OriginalTextCase = objNodeIterator4.Current.Value
                                Case "State"
                                    ' Only the label's Blank flag is restored, and that is the
                                    ' flag placement, the fill and ActivityLayout read.
                                    objLabel.Blank = GetBooleanFromString(objNodeIterator4.Current.Value)
                            End Select

                        End While

                    End While

                End While

                ' Sub New sets ActivityName to "Word Search", so capsules are loaded for this
                ' class.
                If ActivityName = "Word Search" Then

                    ' Load the Capsules
                    WordSearchTable.Capsules.Clear()
                    ' Capsules are cleared first so that a reload does not add to earlier ones.
                    ' ActivityLayout recomputes X1 to Y2 from CellStart and CellEnd, so the stored
                    ' coordinates are replaced at the next layout.
                    objNodeIterator = objNavigator.SelectDescendants("Capsules", "Schoolhouse Technologies", True)
                    objNodeIterator.MoveNext()
                    objNodeIterator2 = objNodeIterator.Current.SelectChildren(XPath.XPathNodeType.Element)
                    While objNodeIterator2.MoveNext()
                        Dim objCapsule As CCapsule = New CCapsule
                        objNodeIterator3 = objNodeIterator2.Current.SelectChildren(XPath.XPathNodeType.Element)
                        While objNodeIterator3.MoveNext()
                            Select Case objNodeIterator3.Current.Name
                                Case "X1"
                                    objCapsule.X1 = GetLocalSingle(objNodeIterator3.Current.Value)
                                Case "Y1"
                                    objCapsule.Y1 = GetLocalSingle(objNodeIterator3.Current.Value)
                                Case "X2"
                                    objCapsule.X2 = GetLocalSingle(objNodeIterator3.Current.Value)
                                Case "Y2"
                                    objCapsule.Y2 = GetLocalSingle(objNodeIterator3.Current.Value)
                                Case "CellStart"
                                    objCapsule.CellStart = CInt(objNodeIterator3.Current.Value)
                                Case "CellEnd"
                                    objCapsule.CellEnd = CInt(objNodeIterator3.Current.Value)
                                Case "Direction"
                                    objCapsule.Direction = CInt(objNodeIterator3.Current.Value)
                            End Select
                        End While

                        ' Finally add the capsule to the collection
                        ' --------------------------------------------------------------------------------
                        WordSearchTable.Capsules.Add(objCapsule)
                    End While
                End If

                objXPathDocument = Nothing
                objNavigator = Nothing

            End If

        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try

    End Sub

    ' _____________________________________________________________________________________________
    ' SaveSpecificProperties()
    ' _____________________________________________________________________________________________
    Public Overrides Sub SaveSpecificProperties(ByVal objXMLTextWriter As XmlTextWriter, ByVal blnSaveSettingsOnly As Boolean)

        ' Writes this activity in parts that LoadActivitySettings and GetActivityData read back by
        ' element name. First comes ActivitySettings with every public property; then, unless only
        ' settings are wanted, ActivityData with each cell's labels, Capsules, WordList and
        ' WordListFilePath. The caller owns the writer and the enclosing elements.
        Try
            Dim objCapsule As CCapsule
            Dim objCell As CCell
            Dim objcolor As Color
            Dim objLabel As CLabel
            Dim objProperty As System.Reflection.PropertyInfo
            Dim objWordItem As CWordItem
            Dim i As Integer = 0
            Dim ii As Integer = 0
            Dim iii As Integer = 0
            Dim sngValue As Single
            ' GetProperties returns every public instance property, inherited ones included, in no
            ' guaranteed order. The reader finds properties by name, so the order does not matter.
            Dim intValue As Integer

            ' Die the property information by sorting the array.
            ' __________________________________________________________________________________________
            Dim arrProperties() As System.Reflection.PropertyInfo = Me.GetType.GetProperties()

            ' Write the element for the activity settings.
            ' __________________________________________________________________________________________
            objXMLTextWriter.WriteStartElement("ActivitySettings")

            ' Loop to catch each property and write to the XML file
            ' __________________________________________________________________________________________
            For Each objProperty In arrProperties

                ' Write the start of the item tag and the name of the property
                ' --------------------------------------------------------------------------------
                objXMLTextWriter.WriteStartElement("Property")
                ' Each property becomes a Property element with Name and Type elements, and the
                ' reader keys on Name only.
                objXMLTextWriter.WriteElementString("Name", objProperty.Name)
                objXMLTextWriter.WriteElementString("Type", objProperty.PropertyType.Name)

                ' Font and Color properties write no Value. The grouped properties write their own
                ' nested content, and every other property writes its ToString text. A property
                ' whose value is Nothing makes ToString throw, which the outer handler reports,
                ' ending the save at that point.
                Select Case objProperty.PropertyType.Name

                    Case "Font"
                    Case "Color"

                    Case "CWordSearchProperties"
                        MUtilities.SaveProperties(objXMLTextWriter, General)
                    Case "CGridProperties"
                        ' Grid and WordBank write themselves through their own SavePropertiesEx
                        ' instead of MUtilities.SaveProperties.
                        Grid.SavePropertiesEx(objXMLTextWriter)
                    Case "CSearchDirectionProperties"
                        MUtilities.SaveProperties(objXMLTextWriter, SearchDirections)
                    Case "CCoordinatesProperties"
                        MUtilities.SaveProperties(objXMLTextWriter, Coordinates)
                    Case "CBadWordCheckProperties"
                        MUtilities.SaveProperties(objXMLTextWriter, BadWordChecker)
                    Case "CCluesPropertiesA"
                        MUtilities.SaveProperties(objXMLTextWriter, Clues)
                    Case "CWordBankPropertiesA"
                        WordBank.SavePropertiesEx(objXMLTextWriter)
                    Case Else
                        objXMLTextWriter.WriteElementString("Value", objProperty.GetValue(Me, Nothing).ToString)
                End Select

                ' Write the end tag for the Document Setting item
                ' --------------------------------------------------------------------------------
                objXMLTextWriter.WriteEndElement()

            Next

            ' Write the end tag for the Document Settings tag
            objXMLTextWriter.WriteEndElement()

            ' With settings only, the writer is left just after ActivitySettings, and no grid,
            ' capsules or word list are written.
            If blnSaveSettingsOnly Then Exit Sub

            ' Write the start of the item tag for the data
            ' __________________________________________________________________________________________
            objXMLTextWriter.WriteStartElement("ActivityData")

            ' Loop to catch each property
            ' __________________________________________________________________________________________
            i = 0
            For Each objCell In WordSearchTable.Cells

                ' Write the start of the item tag and the name of the property
                ' --------------------------------------------------------------------------------
                objXMLTextWriter.WriteStartElement("Cell" & i.ToString)
                i += 1
                ii = 0
                For Each objLabel In objCell.Labels
                    objXMLTextWriter.WriteStartElement("Label" & ii.ToString)
                    objXMLTextWriter.WriteElementString("Text", objLabel.Text)
                    objXMLTextWriter.WriteElementString("Original", objLabel.OriginalTextCase)
                    ' Blank is written with Boolean.ToString and read back with
                    ' GetBooleanFromString.
                    objXMLTextWriter.WriteElementString("State", objLabel.Blank.ToString)
                    objXMLTextWriter.WriteEndElement()
                    ii += 1
                Next

                ' Write the end tag for the Document Setting item
                ' --------------------------------------------------------------------------------
                objXMLTextWriter.WriteEndElement()

            Next

            ' Write the end tag for the Document Settings tag
            ' __________________________________________________________________________________________
            objXMLTextWriter.WriteEndElement()

            ' Loop to catch each property
            ' __________________________________________________________________________________________
            iii = 0

            objXMLTextWriter.WriteStartElement("Capsules")

            For Each objCapsule In WordSearchTable.Capsules

                objXMLTextWriter.WriteStartElement("Capsule" & iii.ToString)

                sngValue = objCapsule.X1
                ' Single values are written with ToString in the current culture.
                objXMLTextWriter.WriteElementString("X1", sngValue.ToString)
                sngValue = objCapsule.Y1
                objXMLTextWriter.WriteElementString("Y1", sngValue.ToString)
                sngValue = objCapsule.X2
                objXMLTextWriter.WriteElementString("X2", sngValue.ToString)
                sngValue = objCapsule.Y2
                objXMLTextWriter.WriteElementString("Y2", sngValue.ToString)
                intValue = objCapsule.CellStart
                objXMLTextWriter.WriteElementString("CellStart", intValue.ToString)
                intValue = objCapsule.CellEnd
                objXMLTextWriter.WriteElementString("CellEnd", intValue.ToString)
                intValue = objCapsule.Direction
                objXMLTextWriter.WriteElementString("Direction", intValue.ToString)

                ' Write the end tag for the Document Setting item
                ' --------------------------------------------------------------------------------
                objXMLTextWriter.WriteEndElement()

                iii += 1

            Next

            ' Write the end tag for the Document Settings tag
            ' __________________________________________________________________________________________
            objXMLTextWriter.WriteEndElement()

            ' Write the start of the item tag and the name of the property
            ' --------------------------------------------------------------------------------
            objXMLTextWriter.WriteStartElement("WordList")

            ' Loop to catch each property
            ' __________________________________________________________________________________________
            For Each objWordItem In WordList

                objXMLTextWriter.WriteStartElement("Item")
                objXMLTextWriter.WriteElementString("Word", objWordItem.Word)
                objXMLTextWriter.WriteElementString("Clue", objWordItem.Clue)
                ' Boolean.ToString writes "True" or "False", which Boolean.Parse in
                ' LoadActivitySettings reads back.
                objXMLTextWriter.WriteElementString("Selected", objWordItem.Selected.ToString)
                objXMLTextWriter.WriteElementString("Active", objWordItem.Active.ToString)
                objXMLTextWriter.WriteElementString("Placed", objWordItem.Placed.ToString)
                objXMLTextWriter.WriteElementString("WordNumber", objWordItem.WordNumber.ToString)
                objXMLTextWriter.WriteEndElement()

            Next

            ' Write the end tag for the word list
            objXMLTextWriter.WriteEndElement()

            ' Write the start of the item tag and the name of the property
            ' --------------------------------------------------------------------------------
            objXMLTextWriter.WriteStartElement("WordListFilePath")
            objXMLTextWriter.WriteElementString("FilePath", WordListFilePath)

            ' Write the end tag for the Document Setting item
            objXMLTextWriter.WriteEndElement()

        Catch ex As Exception
            ' A full disk, recognised only by this exact English message text, is rethrown to the
            ' caller. Every other error is reported here, and the save stops at that point.
            If ex.Message.Trim = "There is not enough space on the disk." Then
                Throw
            Else
                MExceptionHandler.HandleException(m_strModuleName, ex)
            End If
        End Try

    End Sub

    ' _____________________________________________________________________________________________
    ' BadWordCheck()
    ' _____________________________________________________________________________________________
    Public Overrides Sub BadWordCheck()

        Try

            Dim objWordItem As CWordItem
            Dim objCol As CColumn
            Dim objRow As CRow
            Dim objLabel As CLabel
            Dim strBadWord As String
            Dim strCell As String
            Dim strFinalMessage As String
            Dim iCount As Integer

            ' Only the exact value "No" disables the check.
            If BadWordChecker.BadWordCheck = "No" Then Exit Sub

            strBadWord = String.Empty
            iCount = 0

            ' Check each bad word
            ' -----------------------------------------------------------------------------------
            For Each objWordItem In MStart.Workspace.AppSettings.BadWordList
                ' Blank entries in the application's bad word list are skipped. Each stored word
                ' is passed through SimpleCrypt, and the result is used as a regular expression
                ' pattern, so any regex syntax in it takes effect.
                If objWordItem.Word.Trim <> String.Empty Then

                    ' Collect the bad word
                    strBadWord = SimpleCrypt(objWordItem.Word)

                    ' Search by column
                    For Each objCol In GridOverlay.Columns

                        ' Make a word of letters in each row
                        For Each objRow In objCol.Rows

                            ' Each overlay line's label texts are joined into one string. All
                            ' eight columns are searched, so a word hidden backwards is found in
                            ' the reversed copy of its line.
                            strCell = String.Empty
                            For Each objLabel In objRow.Labels
                                strCell = strCell + objLabel.Text
                            Next

                            If strCell.Trim <> String.Empty Then
                                ' Call the function to check the block
                                ' -------------------------------------------------------------------------------
                                If System.Text.RegularExpressions.Regex.IsMatch(strCell, strBadWord, System.Text.RegularExpressions.RegexOptions.IgnoreCase) Then
                                    ' Counts lines that match, not occurrences: a pattern found
                                    ' twice on one line counts once, and a palindrome counts
                                    ' twice, once in a line and once in its reverse.
                                    iCount += 1
                                End If
                            End If

                        Next

                    Next

                End If

            Next

            ' Show any bad words
            ' --------------------------------------------------------------------------------------
            If iCount > 0 Then

                ' The message is prefixed with the count, and the singular text is chosen for
                ' exactly one match.
                If iCount = 1 Then
                    strFinalMessage = " bad word found in activity. Generate" + Chr(13) + Chr(10) + _
                        "again to remove the bad word. Also check that the bad" + Chr(13) + Chr(10) + _
                        "word is not part of any of your list words either forward " + Chr(13) + Chr(10) + _
                        "or reverse."
                Else
                    strFinalMessage = " bad words found in activity. Generate" + Chr(13) + Chr(10) + _
                        "again to remove the bad words. Also check that the bad" + Chr(13) + Chr(10) + _
                        "words are not parts of any of your list words either forward " + Chr(13) + Chr(10) + _
                        "or reverse."
                End If

                ' Show the message
                ' --------------------------------------------------------------------------------------
                MessageBox.Show(iCount.ToString + strFinalMessage, MStart.Workspace.ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If

        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try

    End Sub


    ' _____________________________________________________________________________________________
    ' Draw()
    ' _____________________________________________________________________________________________
    Public Overrides Sub Draw(ByVal intPageNumber As Integer, ByVal objGraphics As Graphics, ByVal intLeftOffSet As Integer, ByVal intTopOffSet As Integer, ByVal sngZoom As Single, ByVal objStringFormat As System.Drawing.StringFormat)

        ' Renders one page. Model units become device pixels as value times sngZoom minus the
        ' scroll offset: Left 100 at zoom 1.5 with offset 20 gives 130. The drawing order is frame
        ' fill, capsules, cell borders, then letters, so letters are painted over the answer
        ' capsules.
        Try

            ' Clues and the word bank can span pages, so they are drawn for every page; everything
            ' after the early exit is for page 0 only.
            MyClues.Draw(intPageNumber, objGraphics, intLeftOffSet, intTopOffSet, sngZoom, objStringFormat)
            MyWordBank.Draw(intPageNumber, objGraphics, intLeftOffSet, intTopOffSet, sngZoom)

            ' Skip if not saving the first page
            If intPageNumber > 0 Then Exit Sub

            Dim iRow As Integer = 0
            Dim iColumn As Integer = 0
            Dim objPen As Pen
            Dim sngX As Single = 0.0
            Dim sngY As Single = 0.0
            Dim sngWidth As Single = 0.0
            Dim sngHeight As Single = 0.0
            Dim sngLineWidth As Single = 0.0
            Dim objPixelRectangle As RectangleF
            Dim i As Integer = 0

            Dim sngX1 As Single = 0.0
            Dim sngY1 As Single = 0.0
            Dim sngX2 As Single = 0.0
            Dim sngY2 As Single = 0.0
            Dim sngRectangleX As Single = 0.0
            Dim sngRectangleY As Single = 0.0
            Dim sngRectangleWidth As Single = 0.0
            Dim sngRectangleHeight As Single = 0.0

            ' Draw the frame around the word search puzzle
            ' __________________________________________________________________________________________
            For Each objRectangle As CRectangle In WordSearchTable.Rectangles

                ' Only the rectangle made visible by the "Border Only" setting is painted.
                If objRectangle.Visible Then

                    sngLineWidth = objRectangle.LineWidth * sngZoom

                    ' See if it must be drawn at all
                    ' ------------------------------------------------------------------------------
                    sngRectangleX = objRectangle.Left * sngZoom - intLeftOffSet
                    sngRectangleY = objRectangle.Top * sngZoom - intTopOffSet
                    sngRectangleWidth = objRectangle.Width * sngZoom
                    sngRectangleHeight = objRectangle.Height * sngZoom
                    objPixelRectangle = New RectangleF(sngRectangleX, sngRectangleY, sngRectangleWidth, sngRectangleHeight)

                    ' The fill uses the rectangle's BackColor and is painted even when the border
                    ' width is zero.
                    Dim objBrush As System.Drawing.SolidBrush = New SolidBrush(objRectangle.BackColor)
                    objGraphics.FillRectangle(objBrush, objPixelRectangle)
                    objBrush.Dispose()


                    ' Draw the table borders
                    If objRectangle.LineWidth <> 0 Then
                        ' Pens and brushes are created and disposed for each shape.
                        objPen = New Pen(objRectangle.Color, sngLineWidth)
                        objGraphics.DrawRectangle(objPen, sngRectangleX, sngRectangleY, sngRectangleWidth, sngRectangleHeight)
                        objPen.Dispose()
                    End If

                End If

            Next

            ' Capsules are drawn only when answers are shown.
            If [Global].ShowAnswers Then

                ' Draw the capsules and lines
                ' __________________________________________________________________________________________
                For Each objCapsule As CCapsule In WordSearchTable.Capsules

                    sngLineWidth = objCapsule.LineWidth * sngZoom

                    If objCapsule.Style = "Capsules" Then

                        ' GetCapsuleDimensions derives two side lines and two Bezier end caps at
                        ' the current zoom and offsets; together they form the rounded outline.
                        objCapsule.GetCapsuleDimensions(sngZoom, intLeftOffSet, intTopOffSet)

                        objPen = New Pen(objCapsule.Color, sngLineWidth)

                        ' Draw the horizontal lines first
                        ' ----------------------------------------------------------------------
                        objGraphics.DrawLine(objPen, objCapsule.LineL.X1, objCapsule.LineL.Y1, objCapsule.LineL.X2, objCapsule.LineL.Y2)
                        objGraphics.DrawLine(objPen, objCapsule.LineR.X1, objCapsule.LineR.Y1, objCapsule.LineR.X2, objCapsule.LineR.Y2)

                        ' Then draw the curve on both ends
                        ' ---------------------------------------------------------------------
                        objGraphics.DrawBezier(objPen, objCapsule.BezierStart.Point1, objCapsule.BezierStart.Point2, _
                            objCapsule.BezierStart.Point3, objCapsule.BezierStart.Point4)
                        objGraphics.DrawBezier(objPen, objCapsule.BezierEnd.Point1, objCapsule.BezierEnd.Point2, _
                            objCapsule.BezierEnd.Point3, objCapsule.BezierEnd.Point4)
                        objPen.Dispose()
                    End If
                    ' A style other than "Capsules" or "Lines" draws nothing.
                    If objCapsule.Style = "Lines" Then
                        objCapsule.GetLineDimensions(sngZoom, intLeftOffSet, intTopOffSet)

                        ' Draw straight lines
                        ' -----------------------------------------------------------------------
                        sngX1 = objCapsule.LineC.X1
                        sngX2 = objCapsule.LineC.X2
                        sngY1 = objCapsule.LineC.Y1
                        sngY2 = objCapsule.LineC.Y2
                        objPen = New Pen(objCapsule.Color, sngLineWidth)
                        objGraphics.DrawLine(objPen, sngX1, sngY1, sngX2, sngY2)
                        objPen.Dispose()
                    End If

                Next

            End If

            ' Draw the labels
            ' __________________________________________________________________________________________
            For Each objCell As CCell In WordSearchTable.Cells

                sngX = objCell.Left * sngZoom - intLeftOffSet
                sngY = objCell.Top * sngZoom - intTopOffSet
                sngWidth = objCell.Width * sngZoom
                sngHeight = objCell.Height * sngZoom

                ' Borders.Visible, set from GridLinesVisible, switches all four sides off at once.
                ' Each side is drawn separately, so neighbouring cells draw their shared edges
                ' twice.
                If objCell.Borders.Visible Then

                    sngLineWidth = objCell.Borders.Width * sngZoom

                    ' Draw the borders
                    ' ------------------------------------------------------------------------------
                    If objCell.Borders.Top Then

                        ' Top
                        ' --------------------------------------------------------------------------
                        sngX1 = sngX
                        sngX2 = sngX1 + sngWidth
                        sngY1 = sngY
                        sngY2 = sngY

                        objPen = New Pen(objCell.Borders.Color, sngLineWidth)
                        objGraphics.DrawLine(objPen, sngX1, sngY1, sngX2, sngY2)
                        objPen.Dispose()

                    End If
                    If objCell.Borders.Left Then
                        ' LEFT
                        ' --------------------------------------------------------------------------
                        sngX1 = sngX
                        sngX2 = sngX
                        sngY1 = sngY
                        sngY2 = sngY + sngHeight

                        objPen = New Pen(objCell.Borders.Color, sngLineWidth)
                        objGraphics.DrawLine(objPen, sngX1, sngY1, sngX2, sngY2)
                        objPen.Dispose()

                    End If
                    If objCell.Borders.Right Then
                        ' RIGHT
                        ' --------------------------------------------------------------------------
                        sngX1 = sngX + sngWidth
                        sngX2 = sngX + sngWidth
                        sngY1 = sngY
                        sngY2 = sngY + sngHeight

                        objPen = New Pen(objCell.Borders.Color, sngLineWidth)
                        objGraphics.DrawLine(objPen, sngX1, sngY1, sngX2, sngY2)
                        objPen.Dispose()

                    End If
                    If objCell.Borders.Bottom Then
                        ' BOTTOM
                        ' --------------------------------------------------------------------------
                        sngX1 = sngX
                        sngX2 = sngX + sngWidth
                        sngY1 = sngY + sngHeight
                        sngY2 = sngY + sngHeight

                        objPen = New Pen(objCell.Borders.Color, sngLineWidth)
                        objGraphics.DrawLine(objPen, sngX1, sngY1, sngX2, sngY2)
                        objPen.Dispose()

                    End If

                End If

                For Each objLabel As CLabel In objCell.Labels

                    ' Skip the label if is set to not print in certin situations
                    ' ----------------------------------------------------------------------
                    If objLabel.Answer AndAlso Not [Global].ShowAnswers Then
                        ' Labels flagged as answers are hidden unless answers are shown.
                        Continue For
                    End If

                    sngX = objLabel.Left * sngZoom - intLeftOffSet
                    sngY = objLabel.Top * sngZoom - intTopOffSet
                    sngWidth = objLabel.Width * sngZoom
                    sngHeight = objLabel.Height * sngZoom

                    objPixelRectangle = New RectangleF(sngX, sngY, sngWidth, sngHeight)

                    ' The font is recreated at its size times the zoom and disposed after use. The
                    ' StringFormat passed in has its alignments overwritten for each label, and
                    ' they stay changed for the caller.
                    Dim objZoomFont As Font = New Font(objLabel.Font.Name, objLabel.Font.Size * sngZoom, objLabel.Font.Style)
                    objStringFormat.LineAlignment = objLabel.Format.LineAlignment
                    objStringFormat.Alignment = objLabel.Format.Alignment
                    Dim MyBrush3 As System.Drawing.SolidBrush = New SolidBrush(objLabel.FontColor)

                    ' Draw the cell text
                    ' ------------------------------------------------------------------------------
                    If objLabel.DrawInRectangle Then
                        ' DrawInRectangle, set for every cell by GetFormattingProperties, centres
                        ' the text in the label rectangle; otherwise the text starts at the
                        ' rectangle's top-left corner.
                        objGraphics.DrawString(objLabel.Text, objZoomFont, MyBrush3, objPixelRectangle, objStringFormat)
                    Else
                        objGraphics.DrawString(objLabel.Text, objZoomFont, MyBrush3, sngX, sngY, objStringFormat)
                    End If
                    objZoomFont.Dispose()
                    MyBrush3.Dispose()

                Next

            Next

        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try

    End Sub

    ' __________________________________________________________________________________________
    ' ChangeSquareSize()
    ' __________________________________________________________________________________________
    Public Sub ChangeSquareSize(ByVal sender As System.Object, ByVal e As MyEventArgs.ChangeSquareSizeEventArgs)
        Try

            Dim strFont As String = String.Empty
            Dim sngSize As Single
            Dim objFont As Font
            Dim iSize, iSize2 As Integer

            ' Ignored while LoadingProperties is True, as during file loading. This method raises
            ' the flag itself around its own font writes.
            If LoadingProperties Then Exit Sub

            ' Get the fonts and match them to the labels
            ' ------------------------------------------------------------------------------
            strFont = String.Empty

            ' Catch font errors
            CatchFontError()

            ' Reset the font
            ' ------------------------------------------------------------------------------
            objFont = New Font(General.MyActivityFont.Name, e.Size, General.MyActivityFont.Style)

            ' Load text box
            ' ------------------------------------------------------------------------------
            LoadingProperties = True
            ' The activity font keeps its name and style and takes the new size from the event.
            strFont = GetShortStringFromFont(objFont)
            General.ActivityFont = strFont

            ' Reset the coordinates size
            ' ------------------------------------------------------------------------------
            iSize = CInt(e.Size * 0.75)
            ' The coordinate font is three quarters of that size, rounded by CInt to the nearest
            ' integer with ties to even: 16 gives 12, 14 gives 10 and 18 gives 14.
            sngSize = iSize
            objFont = New Font(Coordinates.MyCoordinatesFont.Name, sngSize, Coordinates.MyCoordinatesFont.Style)

            ' Load text box
            ' ------------------------------------------------------------------------------
            strFont = GetShortStringFromFont(objFont)
            Coordinates.CoordinatesFont = strFont
            ' Lowered before Generate so that later changes are handled again.
            LoadingProperties = False

            ' Do a refresh and ActivityisDirty
            ' ------------------------------------------------------------------------------
            Display.PropertyGrid.Refresh()
            ' A full Generate follows, so a square-size change also produces a new random layout,
            ' not just a new layout of the same letters.
            Generate()

        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try

    End Sub

End Class
