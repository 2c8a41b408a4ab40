Option Strict Off

Public Module MyStructures

    ''' <summary>
    ''' What the worksheet wizard hands to the main window: the activity chosen (its tree name),
    ''' the data file to load into it and the worksheet title.
    ''' </summary>
    Public Structure WizardOptions
        Public ActivityName As String
        Public DataFilePath As String
        Public WorksheetTitle As String
    End Structure

End Module
