''' <summary>
''' Declares an internal class that adds no members in this part.
''' </summary>
Friend Class CtrlSettingBaseForm

End Class
