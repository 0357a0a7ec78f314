Namespace Trans
    ''' <summary>
    ''' Special conversions into an SJ-P1 parameter set. ParameterTranslatorCsv calls its public
    ''' methods by the names that a translation file gives (one String() argument or none); each
    ''' puts the computed source values into ConvertResult and the further source parameters they
    ''' stand for into ExtendSourceParameters. A name it has no method for converts nothing.
    ''' </summary>
    <System.Runtime.InteropServices.ComVisible(False)> _
    Friend Class SpecialConvertSJP1
        Private mSourceParameter As INVInfoClass
        Private mDestinationParameter As INVInfoClass

        Public ReadOnly ConvertResult As New Dictionary(Of String, String)
        Public ReadOnly ExtendSourceParameters As New Dictionary(Of String, String)

        Public Sub New(ByVal source As INVInfoClass, ByVal destination As INVInfoClass)
            mSourceParameter = source
            mDestinationParameter = destination
        End Sub
    End Class
End Namespace
