Imports System.Drawing.Imaging

''' <summary>
''' Base of the activities in the "Miscellaneous" folder, which need no word list, text or sentence
''' file: the display is only the page and the property grid (UActivityUIM).
''' </summary>
Public Class CMiscActivity
    Inherits CActivity

    Private m_strModuleName As String = "CMiscActivity"

    Public Display As New UActivityUIM

    Public Sub New()
        MyBase.New()
        Display.Dock = DockStyle.Fill
    End Sub

    Public Overrides Sub GenerateNew()
    End Sub

    Public Overrides Function GetDisplay() As System.Windows.Forms.UserControl
        Return Display
    End Function

    ''' <summary>
    ''' After this, Display is Nothing, so GetDisplay, GetPropertyGrid and the drawing methods
    ''' cannot be used until a new display is assigned.
    ''' </summary>
    Public Overrides Sub CloseDisplay()
        Display.Dispose()
        Display = Nothing
    End Sub

    Public Overrides Function GetPropertyGrid() As System.Windows.Forms.PropertyGrid
        Return Display.PropertyGrid
    End Function

    Public Overrides Sub RefreshPropertyGrid()
        Try
            Display.PropertyGrid.Refresh()
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Overrides (as CWordListActivity does), so a call through a CActivity reference also
    ''' releases the display before the base close runs.
    ''' </summary>
    Public Overrides Sub CloseActivity()
        Try
            Display.Dispose()
            Display = Nothing
            MyBase.CloseActivity()
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub

    Public Overrides Sub DrawPage()
        Try
            MUtilities.CatchFontError()
            ' Bounds under 200 are treated as unset and fall back to an 850 by 1100 page. A zoom
            ' below 0.3 becomes 0.5.
            If DocumentProperties.BoundsWidth < 200 Then DocumentProperties.BoundsWidth = 850
            If DocumentProperties.BoundsHeight < 200 Then DocumentProperties.BoundsHeight = 1100
            If Zoom < 0.3 Then Zoom = 0.5
            Display.picPage.Width = CInt(DocumentProperties.BoundsWidth * Zoom)
            Display.picPage.Height = CInt(DocumentProperties.BoundsHeight * Zoom)
            ' A new bitmap on every call; PageGraphics stays bound to it for ReDrawPage.
            Dim imgOld As Image = Display.picPage.Image
            Display.picPage.Image = New Bitmap(Display.picPage.Width, Display.picPage.Height, PixelFormat.Format24bppRgb)
            If PageGraphics IsNot Nothing Then PageGraphics.Dispose()
            If imgOld IsNot Nothing Then imgOld.Dispose()
            PageGraphics = Graphics.FromImage(Display.picPage.Image)
            If CurrentPage > Pages.Count - 1 Then CurrentPage = Pages.Count - 1
            PageDraw(Pages(CurrentPage), PageGraphics, 0, 0, Zoom, True)
            Display.picPage.Visible = True
            Display.picPage.Refresh()
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Draws onto the bitmap from the last DrawPage, so DrawPage must have run first.
    ''' </summary>
    Public Overrides Sub ReDrawPage()
        Try
            If CurrentPage > Pages.Count - 1 Then CurrentPage = Pages.Count - 1
            PageDraw(Pages(CurrentPage), PageGraphics, 0, 0, Zoom, True)
            Display.picPage.Refresh()
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub

End Class
