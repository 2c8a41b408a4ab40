Imports System.ComponentModel

''' <summary>
''' The footer of every page after the first (Footers.SubPageFooter, saved in the AdditionalFooter
''' section). Same options as the first-page footer.
''' </summary>
<Description("Expand to view the options for the footer on subsequent pages."), TypeConverterAttribute(GetType(OptionsConverter))> Public Class CFooterSubPageProperties
    Inherits CFooterPageProperties
End Class
