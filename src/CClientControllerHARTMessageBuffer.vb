''' <summary>
''' Packs values into the HART control's request bytes and unpacks them from its response bytes,
''' each value most significant byte first. bufferIndex is the request byte that the next value
''' goes to. The encoding itself works on plain byte records, so the Profibus client shares it.
''' </summary>
Public Class CClientControllerHARTMessageBuffer

    Dim bufferHARTActiveX As AxHARTXLib.AxHartX
    Public bufferIndex As Integer
    ''' <summary>
    ''' True when the request starts with an index byte, which the response then also starts with.
    ''' </summary>
    Public hasSlotNumber As Boolean

    Public Sub Add8Bit(ByVal value As Byte)
        bufferHARTActiveX.xReqData(bufferIndex) = value
        bufferIndex = bufferIndex + 1
    End Sub

    ''' <summary>
    ''' Writes the data field after whatever the request already holds, such as the index byte.
    ''' </summary>
    Public Sub TransferContentIn(ByRef dataDescriptor As CDataDescriptor, ByRef dataField As CDataField)
        For Each value As Byte In EncodeContent(dataDescriptor, dataField)
            Add8Bit(value)
        Next
    End Sub

    Public Sub TransferContentOut(ByRef dataDescriptor As CDataDescriptor, ByRef messageBuffer As CTestCoordinatorMessageBuffer)
        Dim responseStart As Integer = 0
        Dim record(dataDescriptor.GetDataDescriptionLength() - 1) As Byte
        Dim i As Integer

        If hasSlotNumber Then responseStart = 1
        For i = 0 To record.Length - 1
            record(i) = bufferHARTActiveX.xRespData(responseStart + i)
        Next i
        DecodeContent(dataDescriptor, record, messageBuffer)
    End Sub

    ''' <summary>
    ''' Builds the bytes of a data field in descriptor order: each item's count of values of its
    ''' type, one byte per character for a string, nothing for a skip. For example TUSIGN16 4660
    ''' gives 12 34.
    ''' </summary>
    Public Shared Function EncodeContent(ByRef dataDescriptor As CDataDescriptor, ByRef dataField As CDataField) As Byte()
        Dim record As New List(Of Byte)
        Dim dataFieldEntryIndex As Integer = 0
        Dim entryText As String
        Dim valueBytes() As Byte

        For dataDescriptorItem As Integer = 0 To dataDescriptor.dataDescriptorCount - 1
            For dataDescriptorDataTypeCount As Integer = 0 To dataDescriptor.dataDescriptorItems(dataDescriptorItem).dataDescriptorDataTypeCount - 1
                entryText = dataField.dataFieldEntries(dataFieldEntryIndex).dataFieldEntryText
                dataFieldEntryIndex = dataFieldEntryIndex + 1
                Select Case dataDescriptor.dataDescriptorItems(dataDescriptorItem).dataDescriptorDataType
                    Case TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_TUSIGN8
                        valueBytes = New Byte() {CByte(entryText)}
                    Case TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_STRING
                        valueBytes = New Byte() {CByte(Asc(entryText))}
                    Case TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_TUSIGN16
                        valueBytes = BitConverter.GetBytes(CUShort(entryText))
                    Case TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_TUSIGN32
                        valueBytes = BitConverter.GetBytes(CUInt(entryText))
                    Case TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_TFLOAT
                        valueBytes = BitConverter.GetBytes(CSng(entryText))
                    Case TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_TDOUBLE
                        valueBytes = BitConverter.GetBytes(CDbl(entryText))
                    Case Else
                        valueBytes = New Byte() {}
                End Select
                ' BitConverter gives the machine's order; the record holds the high byte first.
                If BitConverter.IsLittleEndian Then Array.Reverse(valueBytes)
                record.AddRange(valueBytes)
            Next dataDescriptorDataTypeCount
        Next dataDescriptorItem

        EncodeContent = record.ToArray()
    End Function

    ''' <summary>
    ''' Reads a record built as EncodeContent builds it and hands each value to the coordinator's
    ''' buffer, which keeps values in the machine's order.
    ''' </summary>
    Public Shared Sub DecodeContent(ByRef dataDescriptor As CDataDescriptor, ByVal record() As Byte, ByRef messageBuffer As CTestCoordinatorMessageBuffer)
        Dim recordIndex As Integer = 0
        Dim dataType As TDataDescriptorDataType
        Dim valueBytes() As Byte

        For dataDescriptorItem As Integer = 0 To dataDescriptor.dataDescriptorCount - 1
            dataType = dataDescriptor.dataDescriptorItems(dataDescriptorItem).dataDescriptorDataType
            For dataDescriptorDataTypeCount As Integer = 0 To dataDescriptor.dataDescriptorItems(dataDescriptorItem).dataDescriptorDataTypeCount - 1
                ReDim valueBytes(dataDescriptor.GetDataDescriptionTypeByteLength(dataType) - 1)
                Array.Copy(record, recordIndex, valueBytes, 0, valueBytes.Length)
                recordIndex = recordIndex + valueBytes.Length
                If BitConverter.IsLittleEndian Then Array.Reverse(valueBytes)
                Select Case dataType
                    Case TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_TUSIGN8, TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_STRING
                        messageBuffer.Add8BitToMessageBuffer(valueBytes(0))
                    Case TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_TUSIGN16
                        messageBuffer.Add16BitToMessageBuffer(BitConverter.ToUInt16(valueBytes, 0))
                    Case TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_TUSIGN32
                        messageBuffer.Add32BitToMessageBuffer(BitConverter.ToUInt32(valueBytes, 0))
                    Case TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_TFLOAT
                        messageBuffer.AddSingleToMessageBuffer(BitConverter.ToSingle(valueBytes, 0))
                    Case TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_TDOUBLE
                        messageBuffer.AddDoubleToMessageBuffer(BitConverter.ToDouble(valueBytes, 0))
                End Select
            Next dataDescriptorDataTypeCount
        Next dataDescriptorItem
    End Sub

    Public Sub New(ByRef hartActiveX As AxHARTXLib.AxHartX)
        bufferHARTActiveX = hartActiveX
        bufferIndex = 0
        hasSlotNumber = False
    End Sub

End Class
