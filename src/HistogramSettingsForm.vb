''' <summary>
''' Declares a form class that adds no members or handlers here.
''' </summary>
Public Class HistogramSettingsForm

End Class
