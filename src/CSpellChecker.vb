''' <summary>
''' Builds a fixed-size spell-check dialog by overriding the base class's BuildGUI. It sets text,
''' size, position and enabled state on controls the base class already holds, then adds them to the
''' form. Every position is an absolute pixel value inside a 260 by 250 window, laid out as two text
''' areas, each with a row of three 80-pixel buttons beneath it. Any exception raised during layout
''' goes to MExceptionHandler under the form's name instead of propagating to the caller.
''' </summary>
Public Class CSpellChecker
    Inherits Com.Keyoti.RapidSpell.RapidSpellGUI

    Public Sub New()
        MyBase.New()
    End Sub

    Protected Overrides Sub BuildGUI()

        Try

            Size = New Size(260, 250)
            ' Using the starting size as the minimum keeps the form from shrinking below the fixed
            ' layout; maximizing is switched off as well.
            MinimumSize = Me.Size
            MaximizeBox = False

            'Strings
            ignoreButton.Text = "Ignore"
            ignoreAllButton.Text = "Ignore All"
            changeButton.Text = "Change"
            changeAllButton.Text = "Change All"
            cancelButton.Text = "Cancel"
            notInDictionaryLabel.Text = "Not in Dictionary:"
            notInDictionaryLabel.Location = New Point(0, 5)
            notInDictionaryLabel.AutoSize = True

            ignoreButton.Text = "Ignore"
            ignoreButton.FlatStyle = FlatStyle.System
            ' Ignore, Ignore All, Add, Change and Change All all start disabled here; Cancel is
            ' the only button this method enables.
            ignoreButton.Enabled = False
            ignoreButton.Size = New Size(80, 22)
            ignoreButton.Select()
            ' The three buttons sit at x 3, 85 and 167, so with 80-pixel widths each gap is 2
            ' pixels and the last one ends at 247.
            ignoreButton.Location = New Point(3, 88)

            ignoreAllButton.Text = "Ignore All"
            ignoreAllButton.Enabled = False
            ignoreAllButton.Size = New Size(80, 22)
            ignoreAllButton.Location = New Point(85, 88)

            addButton.Text = "Add"
            addButton.Enabled = False
            addButton.Size = New Size(80, 22)
            addButton.Location = New Point(167, 88)

            ' AutoSize is turned off so the multi-line pane keeps its fixed 62-pixel height and
            ' scrolls vertically instead of growing.
            queryWordPane.AutoSize = False
            queryWordPane.Size = New Size(242, 62)
            queryWordPane.Location = New Point(3, 20)
            queryWordPane.AcceptsReturn = True
            queryWordPane.Multiline = True
            queryWordPane.ScrollBars = ScrollBars.Vertical

            suggestionsList.Size = New Size(242, 62)
            suggestionsList.Location = New Point(3, 131)

            suggestionsLabel.Text = "Suggestions:"
            suggestionsLabel.Location = New Point(0, 116)
            suggestionsLabel.AutoSize = True

            changeButton.Text = "Change"
            changeButton.Enabled = False
            changeButton.Size = New Size(80, 22)
            changeButton.Location = New Point(3, 192)

            changeAllButton.Text = "Change All"
            changeAllButton.Enabled = False
            changeAllButton.Size = New Size(80, 22)
            changeAllButton.Location = New Point(85, 192)

            cancelButton.Text = "Cancel"
            cancelButton.Enabled = True
            cancelButton.Size = New Size(80, 22)
            cancelButton.Select()
            cancelButton.Location = New Point(167, 192)

            Controls.Add(notInDictionaryLabel)
            Controls.Add(queryWordPane)
            Controls.Add(ignoreButton)
            Controls.Add(ignoreAllButton)

            Controls.Add(addButton)


            Controls.Add(suggestionsList)
            Controls.Add(changeButton)
            Controls.Add(changeAllButton)
            Controls.Add(suggestionsLabel)


            Controls.Add(cancelButton)

        Catch ex As Exception
            MExceptionHandler.HandleException(Me.Name, ex)
        End Try

    End Sub

End Class
