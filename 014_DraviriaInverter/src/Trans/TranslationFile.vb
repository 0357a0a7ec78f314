' Finds and loads the CSV translation definition for a pair of device types from the install's
' translation folder. It builds a list of mapping rows oriented so that ID1 is always on the
' destination device. Load reads a version row, then two rows mapping a device name to a device
' ID, then one TransItem per row into mTransItemRaw. The constructor then filters the valid rows
' into mTransItem, reversing rows whose DevID2 is the destination. The query methods read either
' the oriented list or the raw rows in file orientation. Valid is False when no file was found or
' loading failed.
Namespace Trans
<System.Runtime.InteropServices.ComVisible(False)> _
Friend Class TranslationFile
    ''' <summary>
    ''' Concatenated directly to installPath, so installPath must end with a path separator.
    ''' </summary>
    Private Const REL_DIR As String = "translation\"
    Private Const EXT As String = ".csv"
    Private Const FILE_VERSION As String = "2.1.10.3"

    Private mFilePath As String
    Private mSrcDevice As String
    Private mDstDevice As String

    Private mFileVersion As String
    Friend ReadOnly Property Valid() As Boolean
        Get
            Return Not String.IsNullOrEmpty(mFilePath)
        End Get
    End Property

    ''' <summary>
    ''' Keys come from column 0 and values from column 1 of the file's second and third rows. The
    ''' constructor looks up dstdev here, so dstdev must match one of those keys.
    ''' </summary>
    Private mDeviceItem As New Dictionary(Of String, String)
    Private mTransItemRaw As New List(Of TransItem)
    Private mTransItem As New List(Of TransItem)
    '
    Private mItemCount As Integer = 0
    ''' <summary>
    ''' itemcount is the minimum number of columns each mapping row must have.
    ''' </summary>
    Friend Sub New(ByVal srcdev As String, ByVal dstdev As String, ByVal itemcount As Integer)
        mSrcDevice = srcdev
        mDstDevice = dstdev
        mFilePath = String.Empty
        mItemCount = itemcount
        ' For srcdev "A" and dstdev "B", "A_B.csv" is tried first, then "B_A.csv". The first
        ' existing file is used.
        Dim text_a As String = srcdev & "_" & dstdev & EXT
        Dim text_b As String = dstdev & "_" & srcdev & EXT
        If IO.File.Exists(SharedResource.installPath & REL_DIR & text_a) Then
            mFilePath = SharedResource.installPath & REL_DIR & text_a
        ElseIf IO.File.Exists(SharedResource.installPath & REL_DIR & text_b) Then
            mFilePath = SharedResource.installPath & REL_DIR & text_b
        End If
        If Not String.IsNullOrEmpty(mFilePath) Then
            Dim flg As Boolean = Load(mFilePath)
            ' Clearing the path makes Valid False. Rows read before the failure stay in
            ' mTransItemRaw, while mTransItem stays empty.
            If Not flg Then
                mFilePath = ""
                Return
            End If
            ' The Dictionary indexer throws KeyNotFoundException if the file does not name dstdev,
            ' and this is not caught here.
            Dim dstDeviceStr As String = mDeviceItem(mDstDevice)

            For Each item As TransItem In mTransItemRaw
                ' Invalid rows are skipped. A row with DevID1 on the destination and Direction One
                ' matches neither branch, because Load rejects rows whose two device IDs are
                ' equal.
                If Not item.Valid Then
                ElseIf item.DevID1.Equals(dstDeviceStr) And item.Direction = TransItem.DirectionType.Both Then
                    mTransItem.Add(item)
                ElseIf item.DevID2.Equals(dstDeviceStr) Then
                    Dim item_a As TransItem = DirectCast(item.Clone, TransItem)
                    item_a.DevID1 = item.DevID2
                    item_a.ParID1 = item.ParID2
                    item_a.DevID2 = item.DevID1
                    item_a.ParID2 = item.ParID1
                    item_a.FixVal1 = item.FixVal2
                    item_a.FixVal2 = item.FixVal1
                    mTransItem.Add(item_a)
                End If
            Next item
        End If
    End Sub

    ''' <summary>
    ''' Checks only that one of the two file names exists without parsing it, so True does not
    ''' guarantee that a constructed instance is Valid.
    ''' </summary>
    Friend Shared Function IsLoadable(ByVal srcdev As String, ByVal dstdev As String) As Boolean
        Dim flg_a As Boolean = False
        Dim dst As String = srcdev & "_" & dstdev & EXT
        Dim src As String = dstdev & "_" & srcdev & EXT
        If IO.File.Exists(SharedResource.installPath & REL_DIR & dst) OrElse IO.File.Exists(SharedResource.installPath & REL_DIR & src) Then
            flg_a = True
        End If
        Return flg_a
    End Function

    ''' <summary>
    ''' Matches on the destination-side ParID1 and returns the stored objects, so edits to them
    ''' change mTransItem.
    ''' </summary>
    Friend Function GetTransMethods(ByVal outname As String) As IList(Of TransItem)
        Dim retlist As IList(Of TransItem) = New List(Of TransItem)
        For i As Integer = 0 To mTransItem.Count - 1
            If mTransItem(i).ParID1 = outname Then
                retlist.Add(mTransItem(i))
            End If
        Next
        Return retlist
    End Function

    ''' <summary>
    ''' Matches the file's ParID2 in the raw rows and returns clones, so callers cannot alter the
    ''' loaded definition.
    ''' </summary>
    Friend Function GetTransMethodsRaw(ByVal outname As String) As IList(Of TransItem)
        Dim retlist As IList(Of TransItem) = New List(Of TransItem)
        For i As Integer = 0 To mTransItemRaw.Count - 1
            If mTransItemRaw(i).ParID2 = outname Then
                retlist.Add(DirectCast(mTransItemRaw(i).Clone, TransItem))
            End If
        Next
        Return retlist
    End Function

    ''' <summary>
    ''' Returns the distinct destination parameter IDs fed by the given source ID, in first-seen
    ''' order. Contains makes this linear per row.
    ''' </summary>
    Public Function GetDstParamIDList(ByVal sSrcId As String) As List(Of String)
        Dim oList As New List(Of String)
        For i As Integer = 0 To mTransItem.Count - 1
            If mTransItem(i).ParID2 = sSrcId AndAlso oList.Contains(mTransItem(i).ParID1) = False Then
                oList.Add(mTransItem(i).ParID1)
            End If
        Next
        Return oList
    End Function

    Public Function GetSrcParamIDList(ByVal sDstId As String) As List(Of String)
        Dim oList As New List(Of String)
        For i As Integer = 0 To mTransItem.Count - 1
            If mTransItem(i).ParID1 = sDstId AndAlso oList.Contains(mTransItem(i).ParID2) = False Then
                oList.Add(mTransItem(i).ParID2)
            End If
        Next
        Return oList
    End Function

    ''' <summary>
    ''' Returns the live list, not a copy.
    ''' </summary>
    Public Function GetTransItemRaw() As List(Of TransItem)
        Return mTransItemRaw
    End Function

    Public Sub AddTransItem(ByVal Item As TransItem)
        mTransItem.Add(Item)
    End Sub

    ''' <summary>
    ''' Removes only the first matching row. Returning right after Remove stops the For Each from
    ''' continuing over the modified list, which would throw.
    ''' </summary>
    Public Sub RemoveByIDs(ByVal src As String, ByVal dst As String)
        For Each item As TransItem In mTransItem
            If item.ParID1 = dst And item.ParID2 = src Then
                mTransItem.Remove(item)
                Return
            End If
        Next item
    End Sub

    Private Function Load(ByVal filepath As String) As Boolean
        Try
            ' Fields are comma-separated UTF-8 with surrounding whitespace trimmed.
            Using MappingFields As New Microsoft.VisualBasic.FileIO.TextFieldParser(filepath, System.Text.Encoding.UTF8)
                MappingFields.TrimWhiteSpace = True
                MappingFields.TextFieldType = FileIO.FieldType.Delimited '分隔符方式
                MappingFields.SetDelimiters(",") '分隔符
                Dim MappingField As String() = MappingFields.ReadFields
                ' ReadFields returns Nothing when there is no data, so an empty file fails the
                ' load.
                If MappingField Is Nothing Then
                    Return False
                End If
                mFileVersion = MappingField(0)
                '
                MappingField = MappingFields.ReadFields
                ' Missing rows, fewer than two fields, or a repeated device name throw here, and
                ' the Catch below turns that into False.
                mDeviceItem.Add(MappingField(0), MappingField(1))
                MappingField = MappingFields.ReadFields
                mDeviceItem.Add(MappingField(0), MappingField(1))
                '
                While Not MappingFields.EndOfData
                    MappingField = MappingFields.ReadFields
                    ' Columns 0 to 10 are read regardless of mItemCount, so a row with fewer than
                    ' 11 fields also throws. Columns 11 and 12 are optional; with exactly 12
                    ' fields, Func and FuncArg stay Nothing.
                    If MappingField.Length < mItemCount Then
                        Throw New IO.InvalidDataException("Invalid translation-def.(less than item count)")
                    End If
                    '
                    Dim item = New TransItem
                    item.DevID1 = MappingField(0)
                    item.ParID1 = MappingField(1)
                    item.DevID2 = MappingField(2)
                    item.ParID2 = MappingField(3)
                    ' Non-numeric text throws InvalidCastException. CBool accepts "True", "False"
                    ' or a number, where zero is False.
                    item.Direction = CInt(MappingField(4))
                    item.Method = CInt(MappingField(5))
                    item.Limit = CInt(MappingField(6))
                    item.FixVal1 = MappingField(7)
                    item.FixVal2 = MappingField(8)
                    item.Valid = CBool(MappingField(9))
                    item.Quality = CInt(MappingField(10))
                    If MappingField.Length >= 13 Then
                        item.Func = MappingField(11)
                        item.FuncArg = MappingField(12)
                    End If
                    '
                    mTransItemRaw.Add(item)
                    '
                    If item.DevID1 = item.DevID2 Then
                        Throw New IO.InvalidDataException("Invalid translation-def.(same in as out)")
                    ElseIf item.Method = TransItem.MethodType.Fix And (String.IsNullOrEmpty(item.FixVal1) Or String.IsNullOrEmpty(item.FixVal2)) Then
                        Throw New IO.InvalidDataException("Invalid translation-def.(value nothing)")
                    End If
                End While
            End Using
        Catch ex As Exception
            ' Any exception, whether I/O, cast, index or validation, makes the whole load fail.
            Return False
        End Try
        Return True
    End Function
    ''' <summary>
    ''' Writes mTransItemRaw as XML, overwriting any existing file at filepath.
    ''' </summary>
    Private Sub Save(ByVal filepath As String)
        Dim serializer As New System.Xml.Serialization.XmlSerializer(GetType(List(Of TransItem)))
        Using writer As New System.IO.StreamWriter(filepath, False, System.Text.Encoding.UTF8)
            serializer.Serialize(writer, mTransItemRaw)
        End Using
    End Sub
End Class
End Namespace
