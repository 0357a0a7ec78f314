''' <summary>
''' The trace data a channel's background trace collects: a stream of samples (at most
''' DataBufferSize bytes, the oldest dropped) read by GetTraceData, and the completed packs read by
''' GetTracePackData. A pack ends where RegTraceInfo is told so.
''' </summary>
<Runtime.InteropServices.ComVisible(False)> _
Friend Class InvTraceBuffManager
    Private mInfo As New List(Of Byte)
    Private mCurrentPack As New List(Of Byte)
    Private mPacks As New Queue(Of Byte())
    Private mPackEnded As Boolean
    Private mReadDataCount As Integer
    Private mDataBufferSize As Integer
    Private mSingleSampleDataSize As Integer
    Private mPackDataSize As Integer

    Friend Sub New(ByVal buffSize As Integer, ByVal unitSize As Integer, ByVal packSize As Integer)
        mDataBufferSize = buffSize
        mSingleSampleDataSize = unitSize
        mPackDataSize = packSize
    End Sub

    Friend Property SingleSampleDataSize() As Integer
        Get
            Return mSingleSampleDataSize
        End Get
        Set(ByVal value As Integer)
            mSingleSampleDataSize = value
        End Set
    End Property

    Friend Property DataBufferSize() As Integer
        Get
            Return mDataBufferSize
        End Get
        Set(ByVal value As Integer)
            mDataBufferSize = value
        End Set
    End Property

    Friend Property PackDataSize() As Integer
        Get
            Return mPackDataSize
        End Get
        Set(ByVal value As Integer)
            mPackDataSize = value
        End Set
    End Property

    Friend Sub ClearTraceInfoBuff()
        SyncLock Me
            mInfo.Clear()
            mPackEnded = False
        End SyncLock
    End Sub

    Friend Sub ClearTracePackBuff()
        SyncLock Me
            mCurrentPack.Clear()
            mPacks.Clear()
        End SyncLock
    End Sub

    Friend Sub ClearReadDataCount()
        SyncLock Me
            mReadDataCount = 0
        End SyncLock
    End Sub

    ''' <summary>Adds length bytes of data from offset; packEnd closes the current pack.</summary>
    Friend Function RegTraceInfo(ByVal data As Byte(), ByVal offset As Integer, ByVal length As Integer, ByVal packEnd As Boolean) As Boolean
        If data Is Nothing OrElse length < 0 OrElse offset + length > data.Length Then
            Return False
        End If
        SyncLock Me
            For i As Integer = offset To offset + length - 1
                mInfo.Add(data(i))
                mCurrentPack.Add(data(i))
            Next
            If mDataBufferSize > 0 AndAlso mInfo.Count > mDataBufferSize Then
                mInfo.RemoveRange(0, mInfo.Count - mDataBufferSize)
            End If
            If packEnd Then
                mPacks.Enqueue(mCurrentPack.ToArray())
                mCurrentPack.Clear()
                mPackEnded = True
            End If
        End SyncLock
        Return True
    End Function

    ''' <summary>
    ''' Takes at most maxLength bytes of whole samples; endOfTrace tells that the samples up to the
    ''' end of a pack have all been read. Returns the number of bytes taken.
    ''' </summary>
    Friend Function ReadTraceInfoOrPackBuff(ByRef data As Byte(), ByVal maxLength As Integer, ByRef endOfTrace As Boolean) As Integer
        SyncLock Me
            Dim count As Integer = Math.Min(maxLength, mInfo.Count)
            If mSingleSampleDataSize > 0 Then
                count -= count Mod mSingleSampleDataSize
            End If
            data = mInfo.GetRange(0, count).ToArray()
            mInfo.RemoveRange(0, count)
            mReadDataCount += count
            endOfTrace = mPackEnded AndAlso mInfo.Count < Math.Max(mSingleSampleDataSize, 1)
            If endOfTrace Then mPackEnded = False
            Return count
        End SyncLock
    End Function

    ''' <summary>Moves at most maxCount completed packs into packs; returns how many.</summary>
    Friend Function ReadTracePackBuff(ByVal packs As List(Of Byte()), ByVal maxCount As Integer) As Integer
        SyncLock Me
            Dim n As Integer = 0
            Do While n < maxCount AndAlso mPacks.Count > 0
                packs.Add(mPacks.Dequeue())
                n += 1
            Loop
            Return n
        End SyncLock
    End Function

    Friend Function GetCntTracePackBuff() As Integer
        SyncLock Me
            Return mPacks.Count
        End SyncLock
    End Function

    Friend Function GetCntTraceInfoBuff() As Integer
        SyncLock Me
            Return mInfo.Count
        End SyncLock
    End Function
End Class
