Imports System.IO
Imports System.Text

Namespace Trace
''' <summary>
''' INIファイル操作クラス
''' </summary>
''' <remarks></remarks>
<System.Runtime.InteropServices.ComVisible(False)> _
Public Class TraceIniFile

#Region "Public Property"

    ''' <summary>
    ''' INIファイルの内容
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property Items() As IDictionary(Of IniSection, String)
        Get
            ' The live dictionary is returned, and Close does not clear it.
            Return contents
        End Get
    End Property

    <System.Runtime.InteropServices.ComVisible(False)> _
    Public Structure IniKey
        Dim keyName As String
        Dim keyValue As String

        Public Overrides Function ToString() As String
            Return keyName
        End Function
    End Structure

    <System.Runtime.InteropServices.ComVisible(False)> _
    Public Structure IniSection
        Dim sectionName As String
        Dim sectionValues As IDictionary(Of IniKey, String)
        Public Overrides Function ToString() As String
            Return sectionName
        End Function
    End Structure

    ''' <summary>
    ''' IniSection型の変数を返す.
    ''' </summary>
    ''' <value></value>
    ''' <returns>セクション型インスタンス</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property NewSection() As IniSection
        Get
            Dim sec As New IniSection
            ' The dictionary is created here so keys can be added to the new section at once.
            sec.sectionValues = New Dictionary(Of IniKey, String)
            Return sec
        End Get
    End Property

    ''' <summary>
    ''' IniKey型の変数を返す
    ''' </summary>
    ''' <value></value>
    ''' <returns>キー型インスタンス</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property NewKey() As IniKey
        Get
            Return Nothing
        End Get
    End Property

#End Region

#Region "Public Methods"

    ''' <summary>
    ''' オープンします.
    ''' </summary>
    ''' <param name="filename">INIファイル名</param>
    ''' <returns>オープンできたら真</returns>
    ''' <remarks></remarks>
    Public Function Open(ByVal filename As String) As Boolean

        ' A second Open without Close returns False and reads nothing. opened is set before
        ' reading, so if the read throws, Open keeps returning False until Close.
        If (opened = True) Then
            Return False
        Else
            ' ファイルオープン成功
            opened = True
        End If

        ' 値取得
        Dim ret As Boolean = Nothing
        Dim sec As IniSection = Nothing
        ' Encoding.Default reads the file in the system ANSI code page.
        Using sr As StreamReader = New StreamReader(filename, Encoding.Default)

            ' 読み込まれたセクションは無効とします.
            sec.sectionValues = Nothing

            ' 全行読み込み.
            While Not sr.EndOfStream

                Dim line As String = sr.ReadLine
                line = line.Trim
                ' Lines starting with "!" are comments. Trimming first lets indented lines be
                ' recognised.
                If (line.StartsWith("!") Or line.Length <= 0) Then

                    ' コメント行や空行の場合はパスする.
                Else

                    ' コメント行ではない.
                    If (line.StartsWith("[") And line.EndsWith("]") And line.Length > 2) Then

                        ' セクションデータを解析する.
                        sec = Nothing
                        ' Trim removes every leading and trailing bracket, so "[[A]]" gives "A".
                        ' "[]" is too short to count as a section and is then ignored as a key
                        ' line.
                        sec.sectionName = line.Trim("["c, "]"c)

                        ' 辞書オブジェクトを生成する.
                        sec.sectionValues = New Dictionary(Of IniKey, String)

                        ' セクション情報を保存する.
                        contents.Add(sec, sec.sectionName)
                    Else

                        ' キーデータを解析する.
                        Dim k As IniKey = Nothing
                        Dim arr() As String = line.Split(New Char() {"="c}, StringSplitOptions.None)
                        ' Keys met before the first section header are dropped. With more than one
                        ' "=", the name ends at the first one, so "a=b=c" gives name "a" and value
                        ' "b=c".
                        If (arr.Length > 2 And arr(0).Length > 0 And Not sec.sectionValues Is Nothing) Then

                            ' "="が２つ以上含まれている場合.
                            Dim wVal As Integer = line.IndexOf("=")
                            k.keyName = line.Substring(0, wVal).Trim
                            k.keyValue = line.Substring(wVal + 1, line.Length - wVal - 1).Trim
                            ' IniKey compares by name and value, so an identical name=value line
                            ' in one section makes Add throw. The same name with another value is
                            ' kept as a separate entry.
                            sec.sectionValues.Add(k, k.keyName)

                        ElseIf arr.Length = 2 And arr(0).Length > 0 And Not sec.sectionValues Is Nothing Then

                            ' "="が一つのみ含まれている場合.
                            k.keyName = arr(0).Trim
                            ' "a=" gives an empty value.
                            k.keyValue = arr(1).Trim
                            sec.sectionValues.Add(k, k.keyName)
                        End If
                    End If
                End If

            End While
        End Using
        Return ret
    End Function

    Public Sub Close()
        opened = False
    End Sub

#End Region

#Region "Private Property"
    Private contents As Dictionary(Of IniSection, String) = New Dictionary(Of IniSection, String)
    Private opened As Boolean = False
#End Region
End Class
End Namespace
