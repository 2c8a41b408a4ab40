' Supplies the property-grid editors that open a dialog when a property's button is pressed. Each
' editor passes the property's current string into the dialog, shows it modally and returns a
' string to store back. BadWordOptions, TextEditor and QuotationSelector build a new form on every
' edit and show it through the grid's IWindowsFormsEditorService. EditorFont, EditorColor and
' OpenPictureDialog keep one dialog per editor and reuse it. Most members catch errors and pass
' them to MExceptionHandler.HandleException with their module name, after which a function returns
' Nothing.
Imports System.ComponentModel, System.Drawing.Design
Imports System.Windows.Forms.Design

''' <summary>
''' Edits the property through an FBadWordOptions form whose hidden text box carries the value in
''' and out.
''' </summary>
<System.Runtime.InteropServices.ComVisible(False)> _
Public Class BadWordOptions
    Inherits UITypeEditor
    Private m_strModuleName As String = "BadWordOptions"
    Private edSvc As IWindowsFormsEditorService
    ''' <summary>
    ''' Needs a context with an instance and a provider; without them the value is returned
    ''' unchanged and no dialog is shown.
    ''' </summary>
    Public Overloads Overrides Function EditValue(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal provider As System.IServiceProvider, ByVal value As Object) As Object
        Try
            If Not context Is Nothing AndAlso Not context.Instance Is Nothing AndAlso Not provider Is Nothing Then
                edSvc = CType(provider.GetService(GetType(IWindowsFormsEditorService)), IWindowsFormsEditorService)
                Dim objObject As FBadWordOptions = New FBadWordOptions()
                objObject.txtHidden.Text = Convert.ToString(value)
                ' The dialog result is not checked, so whatever text the hidden box holds on close
                ' becomes the new value, and the form is disposed afterwards.
                edSvc.ShowDialog(objObject)
                value = objObject.txtHidden.Text
                objObject.Dispose()
            End If
            Return value
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Function 'EditValue
    ''' <summary>
    ''' Modal makes the grid show a button that calls EditValue; without an instance the base class
    ''' style is used, so no button is offered.
    ''' </summary>
    Public Overloads Overrides Function GetEditStyle(ByVal context As System.ComponentModel.ITypeDescriptorContext) As System.Drawing.Design.UITypeEditorEditStyle
        Try
            If Not context Is Nothing AndAlso Not context.Instance Is Nothing Then
                Return UITypeEditorEditStyle.Modal
            Else
                Return MyBase.GetEditStyle(context)
            End If
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Function 'GetEditStyle
End Class

''' <summary>
''' Same flow as BadWordOptions, but the value travels through the Instructions property of an
''' FInstructionsEditor form, again read back whatever the dialog result.
''' </summary>
<System.Runtime.InteropServices.ComVisible(False)> _
Public Class TextEditor
    Inherits UITypeEditor
    Private m_strModuleName As String = "TextEditor"
    Private edSvc As IWindowsFormsEditorService
    Public Overloads Overrides Function EditValue(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal provider As System.IServiceProvider, ByVal value As Object) As Object
        Try
            If Not context Is Nothing AndAlso Not context.Instance Is Nothing AndAlso Not provider Is Nothing Then
                edSvc = CType(provider.GetService(GetType(IWindowsFormsEditorService)), IWindowsFormsEditorService)
                Dim objObject As New FInstructionsEditor
                objObject.Instructions = Convert.ToString(value)
                edSvc.ShowDialog(objObject)
                value = objObject.Instructions
                objObject.Dispose()
            End If
            Return value
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Function 'EditValue
    Public Overloads Overrides Function GetEditStyle(ByVal context As System.ComponentModel.ITypeDescriptorContext) As System.Drawing.Design.UITypeEditorEditStyle
        Try
            If Not context Is Nothing AndAlso Not context.Instance Is Nothing Then
                Return UITypeEditorEditStyle.Modal
            Else
                Return MyBase.GetEditStyle(context)
            End If
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Function 'GetEditStyle
End Class

''' <summary>
''' Round-trips the property between its short string form and a Font through GetFontFromShortString
''' and GetShortStringFromFont.
''' </summary>
<System.Runtime.InteropServices.ComVisible(False)> _
Public Class EditorFont
    Inherits UITypeEditor
    Private m_strModuleName As String = "EditorFont"
    Private editor As FontDialog
    ''' <summary>
    ''' Returns Modal whatever the context, unlike the service-based editors above.
    ''' </summary>
    Public Overrides Function GetEditStyle(ByVal context As  _
    ITypeDescriptorContext) As UITypeEditorEditStyle
        Return UITypeEditorEditStyle.Modal
    End Function
    Public Overrides Function EditValue(ByVal context As _
    ITypeDescriptorContext, ByVal provider As IServiceProvider, _
    ByVal value As Object) As Object
        ' The dialog is created on first use and kept, so later edits reuse it.
        If editor Is Nothing Then
            ' Create the font dialog
            editor = New FontDialog
        End If
        Dim f As String = CStr(value)

        ' These options are set again on every edit, so the dialog offers existing non-vector
        ' fonts with no effects, colour or script choices.
        editor.AllowVectorFonts = False
        editor.AllowSimulations = False
        editor.FontMustExist = True
        editor.ShowEffects = False
        editor.ShowColor = False
        editor.AllowScriptChange = False

        editor.Font = GetFontFromShortString(f)
        ' Shown directly rather than through the editor service, and its result is not checked:
        ' the returned string comes from whatever Font the dialog holds after it closes.
        editor.ShowDialog()
        f = GetShortStringFromFont(editor.Font)
        Return f

    End Function
End Class

''' <summary>
''' Stores colours as strings, converting with GetColorFromString and GetStringFromColor around a
''' reused ColorDialog.
''' </summary>
<System.Runtime.InteropServices.ComVisible(False)> _
Public Class EditorColor
    Inherits UITypeEditor
    Private m_strModuleName As String = "EditorColor"
    Private editor As ColorDialog
    Public Overrides Function GetEditStyle(ByVal context As _
    ITypeDescriptorContext) As UITypeEditorEditStyle
        Return UITypeEditorEditStyle.Modal
    End Function
    Public Overrides Function EditValue(ByVal context As _
    ITypeDescriptorContext, ByVal provider As IServiceProvider, _
    ByVal value As Object) As Object
        Try
            If editor Is Nothing Then
                ' Create the color dialog
                editor = New ColorDialog
            End If
            Dim strColor As String = CStr(value)
            editor.Color = GetColorFromString(strColor)
            ' As in EditorFont, the dialog result is ignored and the dialog's Color after closing
            ' becomes the value.
            editor.ShowDialog()
            strColor = GetStringFromColor(editor.Color)
            Return strColor
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Function
    ''' <summary>
    ''' Returning True makes the grid call PaintValue to draw a colour swatch next to the value.
    ''' </summary>
    Public Overrides Function GetPaintValueSupported(ByVal context _
       As System.ComponentModel.ITypeDescriptorContext) As Boolean
        Return True
    End Function
    ''' <summary>
    ''' Fills the swatch bounds with the colour parsed from the stored string, then disposes the
    ''' brush.
    ''' </summary>
    Public Overrides Sub PaintValue(ByVal e As _
    System.Drawing.Design.PaintValueEventArgs)
        Try
            Dim objSolidBrush As SolidBrush
            Dim objColor As System.Drawing.Color
            Dim strColor As String = CStr(e.Value)
            objColor = GetColorFromString(strColor)
            objSolidBrush = New SolidBrush(objColor)
            e.Graphics.FillRectangle(objSolidBrush, e.Bounds)
            objSolidBrush.Dispose()
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub
End Class

<System.Runtime.InteropServices.ComVisible(False)> _
Public Class OpenPictureDialog
    Inherits FileNameEditor
    Private m_strModuleName As String = "OpenPictureDialog"
    Private m_objDialog As OpenFileDialog
    ''' <summary>
    ''' Mono's FileNameEditor leaves EditValue unimplemented, so the dialog is shown here as
    ''' FileNameEditor shows it: one dialog per editor, set up once by InitializeDialog.
    ''' </summary>
    Public Overrides Function EditValue(ByVal context As ITypeDescriptorContext, ByVal provider As IServiceProvider, ByVal value As Object) As Object
        ' InitializeDialog runs only when the dialog is first built, so the filter and initial
        ' folder are set once per editor instance.
        If m_objDialog Is Nothing Then
            m_objDialog = New OpenFileDialog
            InitializeDialog(m_objDialog)
        End If
        m_objDialog.FileName = Convert.ToString(value)
        ' Only OK replaces the value; any other result returns the original value.
        If m_objDialog.ShowDialog() = DialogResult.OK Then Return m_objDialog.FileName
        Return value
    End Function
    ''' <summary>
    ''' Limits the picker to image types and opens it in the ClipartFolder setting; the filter's
    ''' second half holds the patterns actually matched, including *.jpeg and *.tiff.
    ''' </summary>
    Protected Overrides Sub InitializeDialog(ByVal openFileDialog As System.Windows.Forms.OpenFileDialog)
        Try
            With openFileDialog
                .Filter = "Image Files (*.bmp;*.gif;*.jpg;*.png;*.tif;*.wmf;*.emf)|*.bmp;*.gif;*.jpg;*.jpeg;*.png;*.tif;*.tiff;*.wmf;*.emf"
                .InitialDirectory = MStart.Workspace.AppSettings.ClipartFolder
            End With
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub
End Class

<System.Runtime.InteropServices.ComVisible(False)> _
Public Class QuotationSelector
    Inherits UITypeEditor
    Private m_strModuleName As String = "QuotationSelector"
    Private edSvc As IWindowsFormsEditorService
    ''' <summary>
    ''' Shows an FQuotationSelector form with its label seeded with the current value.
    ''' </summary>
    Public Overloads Overrides Function EditValue(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal provider As System.IServiceProvider, ByVal value As Object) As Object
        Try
            If Not context Is Nothing AndAlso Not context.Instance Is Nothing AndAlso Not provider Is Nothing Then
                edSvc = CType(provider.GetService(GetType(IWindowsFormsEditorService)), IWindowsFormsEditorService)
                Dim objObject As FQuotationSelector = New FQuotationSelector
                objObject.LabelSelection.Text = Convert.ToString(value)
                ' Cancel leaves value untouched; only OK copies the label text back, and the form
                ' is disposed either way.
                Select Case edSvc.ShowDialog(objObject)
                    Case System.Windows.Forms.DialogResult.Cancel

                    Case System.Windows.Forms.DialogResult.OK
                        value = objObject.LabelSelection.Text
                End Select
                objObject.Dispose()
            End If
            Return value
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Function 'EditValue
    ''' <summary>
    ''' Modal when there is an instance to edit, otherwise the base style, matching the other
    ''' service-based editors.
    ''' </summary>
    Public Overloads Overrides Function GetEditStyle(ByVal context As System.ComponentModel.ITypeDescriptorContext) As System.Drawing.Design.UITypeEditorEditStyle
        Try
            If Not context Is Nothing AndAlso Not context.Instance Is Nothing Then
                Return UITypeEditorEditStyle.Modal
            Else
                Return MyBase.GetEditStyle(context)
            End If
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Function 'GetEditStyle
End Class
