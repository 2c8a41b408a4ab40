' Connects a word-list user control to the activity's word state and page rendering. LoadWordList
' runs when the control raises LoadActivityWordList; it copies the control's words into WordList,
' numbering each by its position, and then calls Generate. LoadWorkingWordList picks the selected
' words, randomly chosen and capped by GetMaximumWords, and marks them Active. Subclasses override
' GetMaximumWords and IsRandomized to shape that choice. DrawPage makes a fresh zoomed bitmap and
' draws the current page onto it; ReDrawPage reuses that bitmap's graphics.
Imports System
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports System.Windows.Forms
Imports System.Runtime.InteropServices
Public Class CWordListActivity
    Inherits CActivity

    Private m_strModuleName As String = "CWordListActivity"
    ''' <summary>
    ''' Display is the control returned by GetDisplay. Both CloseDisplay and CloseActivity dispose
    ''' it and set it to Nothing.
    ''' </summary>
    Public Display As New UActivityUI
    ''' <summary>
    ''' LoadWordList sets each item's WordNumber to its index here, and LoadWorkingWordList depends
    ''' on that when it indexes this list by WordNumber.
    ''' </summary>
    Public WordList As New CWordList
    ''' <summary>
    ''' LoadWorkingWordList and GetWorkingWordList each clear and refill this list with new
    ''' CWordItem copies, so editing these copies does not change WordList.
    ''' </summary>
    Public WorkingWordList As New CWordList
    Public PlacedWordList As New CWordList
    Public UnplacedWordList As New CWordList
    Public WordListFilePath As String = String.Empty

    ''' <summary>
    ''' Hooking the event here means every LoadActivityWordList raised by the control reloads
    ''' WordList and calls Generate.
    ''' </summary>
    Public Sub New()

        MyBase.New()
        Display.Dock = DockStyle.Fill
        AddHandler Display.LoadActivityWordList, AddressOf LoadWordList

    End Sub

    ''' <summary>
    ''' Generates a new activity
    ''' </summary>
    ''' <remarks></remarks>
    Overrides Sub GenerateNew()
    End Sub


    Public Overrides Function GetDisplay() As System.Windows.Forms.UserControl
        Return Display
    End Function

    ''' <summary>
    ''' After this call Display is Nothing, so any later member that touches Display raises an
    ''' exception, which its own Catch sends to HandleException.
    ''' </summary>
    Public Overrides Sub CloseDisplay()
        Display.WordList = Nothing
        Display.WordListDataSet = Nothing
        Display.Dispose()
        Display = Nothing
    End Sub

    Public Overrides Function GetPropertyGrid() As System.Windows.Forms.PropertyGrid
        Return Display.PropertyGrid
    End Function

    Public Overrides Sub RefreshPropertyGrid()
        Try
        Catch ex As Exception
            HandleException(m_strModuleName, ex)
        End Try
    End Sub

    ''' <summary>
    ''' With no override this returns 0, the Integer default.
    ''' </summary>
    Public Overridable Function GetMaximumWords() As Integer

    End Function

    ''' <summary>
    ''' With no override this returns False, so LoadWorkingWordList sorts the chosen indices back
    ''' into list order.
    ''' </summary>
    Public Overridable Function IsRandomized() As Boolean

    End Function

    Public Overrides Sub RefreshDataFiles()
        Try
            Display.RefreshFiles()
        Catch ex As Exception
            HandleException(m_strModuleName, ex)
        End Try
    End Sub

    Public Sub ShowWordLists()
        Try
            ' The word-list folder is checked first, so a missing folder leaves the file display
            ' unchanged.
            If System.IO.Directory.Exists(MStart.Workspace.AppSettings.WordListsFolder) = True Then
                Display.ShowFiles(MStart.Workspace.AppSettings.WordListsFolder)
            End If
        Catch ex As Exception
            HandleException(m_strModuleName, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Each word is shown as its 1-based position and the word, for example "3. apple", and the
    ''' item is checked when the word is Selected. Items are appended to whatever the box already
    ''' holds.
    ''' </summary>
    Public Sub ShowWordList()
        Try
            ' determine if the wordlist needs to be populated
            If WordList.Count > 0 Then
                Dim strText As String = String.Empty
                Dim intLoop As Integer
                ' BlockClickEvents stays True while items are added and checked, and is set back
                ' afterwards.
                Display.BlockClickEvents = True
                For Each objWordItem As CWordItem In WordList
                    strText = CStr(intLoop + 1) + ". " + objWordItem.Word
                    Display.CheckedListBox.Items.Add(strText.ToString)
                    If objWordItem.Selected = True Then
                        Display.CheckedListBox.SetItemChecked(intLoop, True)
                    End If
                    intLoop += 1
                Next
                Display.BlockClickEvents = False
            End If
        Catch ex As Exception
            HandleException(m_strModuleName, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Words are read from Display.WordList at the same indices as the CheckedListBox items, so
    ''' that list must have at least as many entries as the box. A shorter list raises an exception
    ''' that HandleException receives.
    ''' </summary>
    Public Sub LoadWordList(ByVal sender As Object, ByVal e As LoadActivityWordListEventArgs)
        Try
            Dim objWordItem As CWordItem
            Dim intLoop As Integer = 0

            ' clear the current worklist
            WordList.Clear()
            With Display
                ' load the work list from the checklistbox
                For intLoop = 0 To .CheckedListBox.Items.Count - 1
                    objWordItem = New CWordItem
                    ' The position becomes the WordNumber, which LoadWorkingWordList later uses as
                    ' an index back into WordList.
                    objWordItem.WordNumber = intLoop
                    objWordItem.Word = .WordList.Item(intLoop).Word
                    objWordItem.Clue = .WordList.Item(intLoop).Clue
                    objWordItem.Selected = .WordList.Item(intLoop).Selected
                    WordList.Add(objWordItem)
                Next
            End With

            ' Generate is called only after WordList has been rebuilt from the display.
            Generate()

        Catch ex As Exception
            HandleException(m_strModuleName, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Copies each box item's check state onto the WordList item at the same index, so the two
    ''' lists must line up position for position.
    ''' </summary>
    Public Sub UpdateWordList()
        Try
            Dim bolSelected As Boolean
            Dim intLoop1 As Integer = 0
            Dim intLoop2 As Integer = 0
            Dim intMax As Integer
            Dim intNumbers As Integer

            intMax = GetMaximumWords()
            bolSelected = False

            ' load the work list from the checklistbox
            intNumbers = Display.CheckedListBox.Items.Count
            For intLoop1 = 0 To intNumbers - 1 Step 1
                bolSelected = Display.CheckedListBox.GetItemChecked(intLoop1)
                WordList.Item(intLoop1).Selected = bolSelected
            Next

        Catch ex As Exception
            HandleException(m_strModuleName, ex)
        End Try

    End Sub

    ''' <summary>
    ''' Copies only Active items, keeping their WordNumber, so the working list can be shorter than
    ''' WordList while each copy still points back to its source item.
    ''' </summary>
    Public Sub GetWorkingWordList()
        Try
            Dim objWordItem As CWordItem
            Dim intLoop1 As Integer = 0

            ' clear the working worklist
            WorkingWordList.Clear()

            ' load the working worklist 
            For intLoop1 = 0 To WordList.Count - 1
                If WordList.Item(intLoop1).Active = True Then
                    objWordItem = New CWordItem
                    objWordItem.WordNumber = WordList.Item(intLoop1).WordNumber
                    objWordItem.Word = WordList.Item(intLoop1).Word
                    objWordItem.Clue = WordList.Item(intLoop1).Clue
                    ' A blank or whitespace clue is replaced by the word itself, so no working
                    ' item has an empty clue.
                    If objWordItem.Clue.Trim = String.Empty Then
                        objWordItem.Clue = objWordItem.Word
                    End If
                    objWordItem.Active = WordList.Item(intLoop1).Active
                    objWordItem.Placed = WordList.Item(intLoop1).Placed
                    WorkingWordList.Add(objWordItem)
                End If
            Next

        Catch ex As Exception
            HandleException(m_strModuleName, ex)
        End Try

    End Sub

    ''' <summary>
    ''' Selected words are gathered, shuffled through random indices and cut to GetMaximumWords.
    ''' Unless IsRandomized returns True they are put back in list order, copied as Active and
    ''' Placed, and their WordList entries are the only ones left Active.
    ''' </summary>
    Public Sub LoadWorkingWordList()
        Try
            Dim bolPlaced As Boolean = True
            Dim intLoop1 As Integer = 0
            Dim intLoop2 As Integer = 0
            Dim intMax As Integer
            Dim intNumbers() As Integer
            Dim intNumTemp() As Integer = New Integer() {}
            Dim intNumTotal As Integer = 0
            Dim objRand As CRandomGenerator
            Dim objRandList As CWordList
            Dim objWordItem As CWordItem

            intMax = GetMaximumWords()

            ' clear the working worklist
            WorkingWordList.Clear()

            ' there are no words so just return without doing anything
            If WordList.Count < 1 Then Exit Sub

            objRandList = New CWordList
            ' create a temporary wordlist so that any words that are not selected can be randomized
            For intLoop1 = 0 To WordList.Count - 1 Step 1
                ' Only Selected words can be chosen; the others are never copied to the working
                ' list.
                If WordList.Item(intLoop1).Selected = True Then
                    objWordItem = New CWordItem
                    objWordItem.WordNumber = WordList.Item(intLoop1).WordNumber
                    objWordItem.Word = WordList.Item(intLoop1).Word
                    objWordItem.Clue = WordList.Item(intLoop1).Clue
                    objRandList.Add(objWordItem)
                End If
            Next

            objRand = New CRandomGenerator
            ' With no selected words this gives an empty array, so intNumTemp stays empty,
            ' WorkingWordList stays empty and all Active flags are cleared below.
            ReDim intNumbers(objRandList.Count - 1)
            objRand.RandomNumbers(intNumbers)

            ' load the working worklist 
            intNumTotal = 0
            ' The limit is checked after each index is copied, so at least one index is always
            ' kept. For example, with 5 selected words, intMax 3 and indices {4,1,3,0,2},
            ' intNumTemp becomes {4,1,3}, and sorting gives {1,3,4}. With the base GetMaximumWords
            ' returning 0, only the first index is kept.
            For intLoop1 = 0 To intNumbers.Length - 1
                ReDim Preserve intNumTemp(intLoop1)
                intNumTemp(intLoop1) = intNumbers(intLoop1)
                ' don't load more words than a set max
                If intLoop1 + 1 >= intMax Then Exit For
            Next
            ' check to see if the numbers should be sorted or left as is
            If IsRandomized() = False Then
                'sort the numbers because they must remain in the correct order
                Array.Sort(intNumTemp)
            End If
            ' intNumTemp holds positions in objRandList, not WordNumbers, and each copied item
            ' takes its WordNumber from that position.
            For intLoop1 = 0 To intNumTemp.Length - 1 Step 1
                objWordItem = New CWordItem
                objWordItem.WordNumber = objRandList.Item(intNumTemp(intLoop1)).WordNumber
                objWordItem.Word = objRandList.Item(intNumTemp(intLoop1)).Word
                objWordItem.Clue = objRandList.Item(intNumTemp(intLoop1)).Clue
                If objWordItem.Clue.Trim = String.Empty Then
                    objWordItem.Clue = objWordItem.Word
                End If
                objWordItem.Active = True
                objWordItem.Placed = True
                WorkingWordList.Add(objWordItem)
            Next

            ' Every Active flag is cleared first, so after the next loop only the words just
            ' placed in the working list are Active.
            For Each objWordItem In WordList
                objWordItem.Active = False
            Next

            For Each objWordItem In WorkingWordList
                ' WordNumber is used as an index into WordList, which holds only while WordNumber
                ' equals the item's position, as LoadWordList sets it.
                WordList.Item(objWordItem.WordNumber).Active = True
            Next

        Catch ex As Exception
            HandleException(m_strModuleName, ex)
        End Try

    End Sub

    ''' <summary>
    ''' Fills PlacedWordList with copies of the WordList items flagged Placed, keeping their word,
    ''' clue and WordNumber.
    ''' </summary>
    Public Sub LoadPlacedWordList()
        Try
            Dim intLoop1 As Integer = 0
            Dim objWordItem As CWordItem
            Dim objWordItem1 As CWordItem
            ' clear the current placed worklist
            PlacedWordList.Clear()

            ' load the placed wordlist from the unplaced wordlist
            If WordList.Count > 0 Then
                For Each objWordItem1 In WordList
                    If objWordItem1.Placed = True Then
                        objWordItem = New CWordItem
                        objWordItem.Word = objWordItem1.Word
                        objWordItem.Clue = objWordItem1.Clue
                        objWordItem.WordNumber = objWordItem1.WordNumber
                        PlacedWordList.Add(objWordItem)
                    End If
                Next
            End If

            intLoop1 = PlacedWordList.Count

        Catch ex As Exception
            HandleException(m_strModuleName, ex)
        End Try

    End Sub

    ''' <summary>
    ''' Closes the display
    ''' </summary>
    Overrides Sub CloseActivity()
        ' The word lists and the display are released before the base class closes, so nothing in
        ' this class can be used afterwards.
        Try
            WordList = Nothing
            WorkingWordList = Nothing
            PlacedWordList = Nothing
            UnplacedWordList = Nothing
            WordListFilePath = Nothing
            Display.Dispose()
            Display = Nothing
            MyBase.CloseActivity()
        Catch ex As Exception
            HandleException(m_strModuleName, ex)
        End Try
    End Sub


    Overrides Sub DrawPage()
        Try
            ' catch errant font sizes
            CatchFontError()
            ' set the picbox dimensions and image
            If DocumentProperties.BoundsWidth < 200 Then DocumentProperties.BoundsWidth = 850
            If DocumentProperties.BoundsHeight < 200 Then DocumentProperties.BoundsHeight = 1100
            If Zoom < 0.3 Then Zoom = 0.5
            ' Bounds under 200 fall back to 850 by 1100, and a zoom under 0.3 becomes 0.5, so the
            ' picture box is at least 425 by 550 pixels in that case.
            Display.picPage.Width = CInt(DocumentProperties.BoundsWidth * Zoom)
            Display.picPage.Height = CInt(DocumentProperties.BoundsHeight * Zoom)
            Dim objOldImage As System.Drawing.Image = Display.picPage.Image
            Dim objOldGraphics As Graphics = PageGraphics
            ' The new bitmap and its Graphics are set before the old ones are disposed, so the
            ' picture box never shows an image that has already been disposed.
            Display.picPage.Image = New Bitmap(Display.picPage.Width, Display.picPage.Height, Imaging.PixelFormat.Format24bppRgb)
            PageGraphics = Graphics.FromImage(Display.picPage.Image)
            If objOldGraphics IsNot Nothing Then objOldGraphics.Dispose()
            If objOldImage IsNot Nothing Then objOldImage.Dispose()
            ' Draw the page

            If CurrentPage > Pages.Count - 1 Then
                ' A page index past the end is moved to the last page before drawing.
                CurrentPage = Pages.Count - 1
            End If
            PageDraw(Pages(CurrentPage), PageGraphics, 0, 0, Me.Zoom, True)
            Display.picPage.Visible = True
            Display.picPage.Refresh()

        Catch ex As Exception
            HandleException(m_strModuleName, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Draws onto the existing PageGraphics without resizing or replacing the bitmap, so DrawPage
    ''' must have run first to create it.
    ''' </summary>
    Overrides Sub ReDrawPage()
        Try
            If CurrentPage > Pages.Count - 1 Then
                CurrentPage = Pages.Count - 1
            End If
            PageDraw(Pages(CurrentPage), PageGraphics, 0, 0, Me.Zoom, True)
            Display.picPage.Refresh()
        Catch ex As Exception
            HandleException(m_strModuleName, ex)
        End Try
    End Sub


End Class
