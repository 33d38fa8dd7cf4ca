''' <summary>
''' Moves Modbus values between text fields, the byte array MessageBuffer of an ActiveX control, and
''' a test coordinator message buffer. TransferContentIn walks a data descriptor, converts each
''' data-field text entry by its type and writes the bytes through the Add methods.
''' TransferContentOut walks the descriptor again, reads bytes through the Get methods and passes
''' each value on to CTestCoordinatorMessageBuffer. All these methods share bufferIndex as a running
''' byte offset, so each transfer begins with ResetIndexes, and values must be read in the order
''' they were written. For 32- and 64-bit values, IEEE_NORMAL puts the high 16-bit word first; any
''' other setting keeps plain little-endian order.
''' </summary>
Public Class CClientControllerModbusMessageBuffer
    ' access
    ' - ControlArray -> values
    ' - get values from message buffer

    Dim bufferModbusActiveX As AxModbusActiveXLib.AxModbusActiveX
    ''' <summary>
    ''' Byte offset in MessageBuffer where the next Add writes or the next Get reads. Each Add or
    ''' Get moves it past the bytes it handled, so calls must follow the descriptor's order exactly.
    ''' </summary>
    Dim bufferIndex As Integer
    ''' <summary>
    ''' This plays two roles. It counts the coil bytes that AddCoilBit writes, and is a single-bit
    ''' mask (1, 2, 4 ... 128) in GetCoil. ResetIndexes sets it to 0; the constructor sets it to 1.
    ''' </summary>
    Dim bufferCoilIndex As Integer

    ''' <summary>
    ''' Both transfers call this first, so each one starts at byte 0 of MessageBuffer however far an
    ''' earlier call moved the offset.
    ''' </summary>
    Public Sub ResetIndexes()
        ' reset indexes
        bufferIndex = 0
        bufferCoilIndex = 0
    End Sub
    ''' <summary>
    ''' Reads the values the descriptor lists from MessageBuffer, starting at byte 0, and appends
    ''' them to messageBuffer in descriptor order, each item dataDescriptorDataTypeCount times.
    ''' Unlike TransferContentIn, this loop does not test for SKIP, so bytes are read for every
    ''' item.
    ''' </summary>
    Public Sub TransferContentOut(ByRef dataDescriptor As CDataDescriptor, ByRef messageBuffer As CTestCoordinatorMessageBuffer, modbusWordOrderSettings As TClientControllerModbusWordOrderSettings, isCoilCommand As Boolean)
        Dim dataDescriptorItem As Integer
        Dim dataDescriptorDataTypeCount As Integer

        ResetIndexes()

        For dataDescriptorItem = 0 To dataDescriptor.dataDescriptorCount - 1
            ' For a coil item the counter runs from 0 to the coil count minus 1 and is passed to
            ' GetCoils as the coil number.
            For dataDescriptorDataTypeCount = 0 To dataDescriptor.dataDescriptorItems(dataDescriptorItem).dataDescriptorDataTypeCount - 1 ' -1 for counter
                'actual values
                If isCoilCommand And dataDescriptor.dataDescriptorItems(dataDescriptorItem).dataDescriptorDataType = TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_TUSIGN8 Then ' exception for coilcommands
                    ' Under a coil command an 8-bit item is one packed byte of eight coils. It is
                    ' read as a single byte, so the offset moves by 1 instead of the 2 that
                    ' Get8Bit uses.
                    messageBuffer.Add8BitToMessageBuffer(GetCoilBytes())
                ElseIf dataDescriptor.dataDescriptorItems(dataDescriptorItem).dataDescriptorDataType = TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_COIL Then
                    ' The loop counter is the coil number, read from the bytes that start at
                    ' bufferIndex. CByte limits it to 255.
                    GetValues(dataDescriptor.dataDescriptorItems(dataDescriptorItem).dataDescriptorDataType, messageBuffer, CByte(dataDescriptorDataTypeCount))
                Else
                    ' Every other type goes through GetValue, including 8-bit items outside a coil
                    ' command. GetValue reads by type and moves the offset by that type's width.
                    GetValue(dataDescriptor.dataDescriptorItems(dataDescriptorItem).dataDescriptorDataType, messageBuffer, modbusWordOrderSettings)
                End If
            Next dataDescriptorDataTypeCount

        Next dataDescriptorItem
    End Sub
    ''' <summary>
    ''' Converts the text entries of dataField into bytes in MessageBuffer, starting at byte 0 and
    ''' following the descriptor. Entries are consumed only for items not marked SKIP, so dataField
    ''' holds values for the sent items alone, in descriptor order.
    ''' </summary>
    Public Sub TransferContentIn(ByRef dataDescriptor As CDataDescriptor, ByRef dataField As CDataField, modbusWordOrderSettings As TClientControllerModbusWordOrderSettings, isCoilCommand As Boolean)
        Dim dataDescriptorItem As Integer
        Dim dataDescriptorDataTypeCount As Integer
        ' Index of the next dataField entry. It is shared across all items and moves forward one
        ' entry per value.
        Dim positionCounter As Integer = 0
        ' Collects up to eight coil values as bits 0 to 7 before AddCoilBit writes them as one
        ' byte.
        Dim coilByte As Integer = 0

        ResetIndexes()

        For dataDescriptorItem = 0 To dataDescriptor.dataDescriptorCount - 1
            ' Items marked SKIP write no bytes and consume no dataField entry.
            If Not dataDescriptor.dataDescriptorItems(dataDescriptorItem).dataDescriptorOperation = TDataDescriptorOperation.DATA_DESCRIPTOR_OPERATION_SKIP Then
                If Not (dataDescriptor.dataDescriptorItems(dataDescriptorItem).dataDescriptorDataType = TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_COIL) Then
                    For dataDescriptorDataTypeCount = 0 To dataDescriptor.dataDescriptorItems(dataDescriptorItem).dataDescriptorDataTypeCount - 1 ' -1 for counter
                        'actual values
                        If isCoilCommand And dataDescriptor.dataDescriptorItems(dataDescriptorItem).dataDescriptorDataType = TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_TUSIGN8 Then ' exception for coilcommands: one byte of 8 coils
                            ' Here the entry text is the whole packed byte, so it goes through the
                            ' coil path as a single byte. For example, "5" sets coils 0 and 2, and
                            ' the offset moves by 1, not 2.
                            AddValue(dataField.dataFieldEntries(positionCounter).dataFieldEntryText, TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_COIL, modbusWordOrderSettings)
                        Else
                            ' Other types are converted by AddValue and written at their own
                            ' width.
                            AddValue(dataField.dataFieldEntries(positionCounter).dataFieldEntryText, dataDescriptor.dataDescriptorItems(dataDescriptorItem).dataDescriptorDataType, modbusWordOrderSettings)
                        End If
                        positionCounter += 1
                    Next dataDescriptorDataTypeCount
                Else
                    ' For a coil item each entry holds one coil. With 10 coils, counters 0 to 7
                    ' fill a byte that is written at counter 7. Counters 8 and 9 fill bits 0 and 1
                    ' of a second byte, which is written after the loop.
                    For dataDescriptorDataTypeCount = 0 To dataDescriptor.dataDescriptorItems(dataDescriptorItem).dataDescriptorDataTypeCount - 1
                        ' The entry converts through CLng, is shifted to bit counter Mod 8 and is
                        ' added to the byte. Entries "1", "0", "1" therefore give 1 + 0 + 4 = 5.
                        coilByte = coilByte + (CLng(dataField.dataFieldEntries(positionCounter).dataFieldEntryText) << (dataDescriptorDataTypeCount Mod 8)) ' fill byte with value
                        If (dataDescriptorDataTypeCount + 1) Mod 8 = 0 Then ' for every eight coils -> extract byte and refresh
                            AddCoilBit(coilByte)
                            coilByte = 0
                        End If
                        ' The entry index moves forward even when a byte has just been written, so
                        ' it counts coils, not bytes.
                        positionCounter += 1
                    Next dataDescriptorDataTypeCount
                    ' After the loop the counter equals the coil count. If the count is not a
                    ' multiple of eight, the partial byte is written here with its unused upper
                    ' bits at 0. A count of 0, 8 or 16 writes nothing more.
                    If Not dataDescriptorDataTypeCount Mod 8 = 0 Then
                        AddCoilBit(coilByte)
                        coilByte = 0
                    End If
                End If
            End If
        Next dataDescriptorItem
    End Sub
    ''' <summary>
    ''' Converts one text value to the given type and writes it at the current offset through the
    ''' matching Add method. dataFieldItem is passed ByVal, so the assignments back to it change
    ''' only the local copy and leave the caller's text as it was. A type not listed writes nothing
    ''' and leaves the offset unchanged.
    ''' </summary>
    Public Sub AddValue(dataFieldItem As String, dataDescriptorDataType As TDataDescriptorDataType, modbusWordOrderSettings As TClientControllerModbusWordOrderSettings)
        ' A conversion failure, such as text that is not numeric, 300 for an 8-bit value, or empty
        ' text for a boolean, throws out of this method, so no message is sent with a value missing.
        Select Case dataDescriptorDataType
            Case TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_TUSIGN8
                Dim byteValue As Byte = CByte(dataFieldItem)
                Add8Bit(byteValue)
                dataFieldItem = CStr(byteValue)
            Case TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_COIL
                Dim byteValue As Byte = CByte(dataFieldItem)
                ' The coil type writes one raw byte and moves the offset by 1. TransferContentIn
                ' uses this path for the packed bytes of coil commands.
                AddCoilBit(byteValue)
                dataFieldItem = CStr(byteValue)
            Case TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_TBOOLEAN
                ' The value itself is stored, so "1" becomes 1.
                Add8Bit(CByte(dataFieldItem))
            ' 16-bit values ignore the word-order setting; only 32- and 64-bit values use it.
            Case TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_TUSIGN16
                Dim shortValue As UShort = CUShort(dataFieldItem)
                Add16Bit(shortValue)
                dataFieldItem = CStr(shortValue)
            Case TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_TFLOAT
                Dim singleValue As Single = CSng(dataFieldItem)
                AddSingle(singleValue, modbusWordOrderSettings)
                dataFieldItem = CStr(singleValue)
            Case TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_TUSIGN32
                Dim integerValue As UInteger = CUInt(dataFieldItem)
                Add32Bit(integerValue, modbusWordOrderSettings)
                dataFieldItem = CStr(integerValue)
            Case TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_TDOUBLE
                Dim doubleValue As Double = CDbl(dataFieldItem)
                AddDouble(doubleValue, modbusWordOrderSettings)
                dataFieldItem = CStr(doubleValue)
        End Select
    End Sub
    ''' <summary>
    ''' An 8-bit value fills a 2-byte slot, the value and then 0, so it takes the room of one 16-bit
    ''' register. Get8Bit skips the same 2 bytes.
    ''' </summary>
    Public Sub Add8Bit(ByRef value As Byte)
        bufferModbusActiveX.MessageBuffer(bufferIndex) = value
        bufferModbusActiveX.MessageBuffer(bufferIndex + 1) = 0
        bufferIndex = bufferIndex + 2
    End Sub
    ''' <summary>
    ''' Coil bytes are packed one per eight coils, with no padding byte after them.
    ''' </summary>
    Public Sub AddCoilBit(ByRef value As Byte)
        ' The byte goes at the current offset, after any values added before it.
        bufferModbusActiveX.MessageBuffer(bufferIndex) = value
        bufferIndex = bufferIndex + 1
        bufferCoilIndex = bufferCoilIndex + 1
    End Sub
    ''' <summary>
    ''' BitConverter gives the machine's byte order, which is little-endian on common platforms.
    ''' 6526 (0x197E) is therefore written as 7E then 19, and Get16Bit rebuilds it in that order.
    ''' </summary>
    Public Sub Add16Bit(ByRef value As UShort)
        Dim integerBuffer(1) As Byte

        integerBuffer = BitConverter.GetBytes(value)

        bufferModbusActiveX.MessageBuffer(bufferIndex) = integerBuffer(0)
        bufferModbusActiveX.MessageBuffer(bufferIndex + 1) = integerBuffer(1)
        bufferIndex = bufferIndex + 2
    End Sub
    ''' <summary>
    ''' With IEEE_NORMAL the high 16-bit word goes first and each word stays little-endian. For
    ''' example, 67896 is 0x00010938, whose bytes 38 09 01 00 are written as 01 00 38 09. Any other
    ''' setting writes the plain bytes 38 09 01 00.
    ''' </summary>
    Public Sub Add32Bit(ByRef value As UInt32, modbusWordOrderSettings As TClientControllerModbusWordOrderSettings)
        Dim integerBuffer(3) As Byte

        integerBuffer = BitConverter.GetBytes(value)
        If modbusWordOrderSettings = TClientControllerModbusWordOrderSettings.MODBUS_WORD_ORDER_SETTINGS_IEEE_NORMAL Then
            bufferModbusActiveX.MessageBuffer(bufferIndex) = integerBuffer(2)
            bufferModbusActiveX.MessageBuffer(bufferIndex + 1) = integerBuffer(3)
            bufferModbusActiveX.MessageBuffer(bufferIndex + 2) = integerBuffer(0)
            bufferModbusActiveX.MessageBuffer(bufferIndex + 3) = integerBuffer(1)
        Else
            bufferModbusActiveX.MessageBuffer(bufferIndex) = integerBuffer(0)
            bufferModbusActiveX.MessageBuffer(bufferIndex + 1) = integerBuffer(1)
            bufferModbusActiveX.MessageBuffer(bufferIndex + 2) = integerBuffer(2)
            bufferModbusActiveX.MessageBuffer(bufferIndex + 3) = integerBuffer(3)
        End If
        bufferIndex = bufferIndex + 4
    End Sub
    ''' <summary>
    ''' Swaps words the same way as Add32Bit, applied to the four IEEE 754 bytes of the single.
    ''' </summary>
    Public Sub AddSingle(ByRef value As Single, modbusWordOrderSettings As TClientControllerModbusWordOrderSettings)
        Dim bytes(3) As Byte

        bytes = BitConverter.GetBytes(value)
        If modbusWordOrderSettings = TClientControllerModbusWordOrderSettings.MODBUS_WORD_ORDER_SETTINGS_IEEE_NORMAL Then
            bufferModbusActiveX.MessageBuffer(bufferIndex) = bytes(2)
            bufferModbusActiveX.MessageBuffer(bufferIndex + 1) = bytes(3)
            bufferModbusActiveX.MessageBuffer(bufferIndex + 2) = bytes(0)
            bufferModbusActiveX.MessageBuffer(bufferIndex + 3) = bytes(1)
        Else
            bufferModbusActiveX.MessageBuffer(bufferIndex) = bytes(0)
            bufferModbusActiveX.MessageBuffer(bufferIndex + 1) = bytes(1)
            bufferModbusActiveX.MessageBuffer(bufferIndex + 2) = bytes(2)
            bufferModbusActiveX.MessageBuffer(bufferIndex + 3) = bytes(3)
        End If
        bufferIndex = bufferIndex + 4
    End Sub
    ''' <summary>
    ''' With IEEE_NORMAL the four 16-bit words are written in reverse order, highest first, and each
    ''' stays little-endian. GetDouble reverses this exactly.
    ''' </summary>
    Public Sub AddDouble(ByRef value As Double, modbusWordOrderSettings As TClientControllerModbusWordOrderSettings)
        Dim bytes(7) As Byte

        bytes = BitConverter.GetBytes(value)
        If modbusWordOrderSettings = TClientControllerModbusWordOrderSettings.MODBUS_WORD_ORDER_SETTINGS_IEEE_NORMAL Then
            bufferModbusActiveX.MessageBuffer(bufferIndex) = bytes(6)
            bufferModbusActiveX.MessageBuffer(bufferIndex + 1) = bytes(7)
            bufferModbusActiveX.MessageBuffer(bufferIndex + 2) = bytes(4)
            bufferModbusActiveX.MessageBuffer(bufferIndex + 3) = bytes(5)
            bufferModbusActiveX.MessageBuffer(bufferIndex + 4) = bytes(2)
            bufferModbusActiveX.MessageBuffer(bufferIndex + 5) = bytes(3)
            bufferModbusActiveX.MessageBuffer(bufferIndex + 6) = bytes(0)
            bufferModbusActiveX.MessageBuffer(bufferIndex + 7) = bytes(1)
        Else
            bufferModbusActiveX.MessageBuffer(bufferIndex) = bytes(0)
            bufferModbusActiveX.MessageBuffer(bufferIndex + 1) = bytes(1)
            bufferModbusActiveX.MessageBuffer(bufferIndex + 2) = bytes(2)
            bufferModbusActiveX.MessageBuffer(bufferIndex + 3) = bytes(3)
            bufferModbusActiveX.MessageBuffer(bufferIndex + 4) = bytes(4)
            bufferModbusActiveX.MessageBuffer(bufferIndex + 5) = bytes(5)
            bufferModbusActiveX.MessageBuffer(bufferIndex + 6) = bytes(6)
            bufferModbusActiveX.MessageBuffer(bufferIndex + 7) = bytes(7)
        End If
        bufferIndex = bufferIndex + 8
    End Sub
    ''' <summary>
    ''' Reads the value byte of a 2-byte slot and skips the padding byte. The word-order argument is
    ''' not used.
    ''' </summary>
    Public Function Get8Bit(modbusWordOrderSettings As TClientControllerModbusWordOrderSettings) As Byte
        Dim value As Byte
        value = bufferModbusActiveX.MessageBuffer(bufferIndex)
        bufferIndex = bufferIndex + 2
        Return value
    End Function
    ''' <summary>
    ''' Rebuilds the value low byte first, to match Add16Bit: 7E then 19 gives 0x7E Or 0x1900 =
    ''' 6526. The word-order argument is not used.
    ''' </summary>
    Public Function Get16Bit(modbusWordOrderSettings As TClientControllerModbusWordOrderSettings) As UShort
        Dim integerValue As UInt16
        Dim integerBuffer As UInt16 = 0
        integerValue = bufferModbusActiveX.MessageBuffer(bufferIndex)
        bufferIndex = bufferIndex + 1
        integerBuffer = bufferModbusActiveX.MessageBuffer(bufferIndex)
        integerBuffer = integerBuffer << 8
        integerValue = integerValue Or integerBuffer
        bufferIndex = bufferIndex + 1
        Return integerValue
    End Function
    ''' <summary>
    ''' The inverse of Add32Bit. With IEEE_NORMAL the first two bytes form the high word, so 01 00
    ''' 38 09 gives 0x10000 Or 0x938 = 67896.
    ''' </summary>
    Public Function Get32Bit(modbusWordOrderSettings As TClientControllerModbusWordOrderSettings) As UInt32
        Dim integerValue As UInt32
        Dim integerBuffer As UInt32 = 0
        If modbusWordOrderSettings = TClientControllerModbusWordOrderSettings.MODBUS_WORD_ORDER_SETTINGS_IEEE_NORMAL Then
            integerValue = bufferModbusActiveX.MessageBuffer(bufferIndex)
            integerValue = integerValue << 16
            bufferIndex = bufferIndex + 1
            integerBuffer = bufferModbusActiveX.MessageBuffer(bufferIndex)
            integerBuffer = integerBuffer << 24
            integerValue = integerValue Or integerBuffer
            bufferIndex = bufferIndex + 1
            integerBuffer = bufferModbusActiveX.MessageBuffer(bufferIndex)
            integerValue = integerValue Or integerBuffer
            bufferIndex = bufferIndex + 1
            integerBuffer = bufferModbusActiveX.MessageBuffer(bufferIndex)
            integerBuffer = integerBuffer << 8
            integerValue = integerValue Or integerBuffer
            bufferIndex = bufferIndex + 1
        Else
            integerValue = bufferModbusActiveX.MessageBuffer(bufferIndex)
            bufferIndex = bufferIndex + 1
            integerBuffer = bufferModbusActiveX.MessageBuffer(bufferIndex)
            integerBuffer = integerBuffer << 8
            integerValue = integerValue Or integerBuffer
            bufferIndex = bufferIndex + 1
            integerBuffer = bufferModbusActiveX.MessageBuffer(bufferIndex)
            integerBuffer = integerBuffer << 16
            integerValue = integerValue Or integerBuffer
            bufferIndex = bufferIndex + 1
            integerBuffer = bufferModbusActiveX.MessageBuffer(bufferIndex)
            integerBuffer = integerBuffer << 24
            integerValue = integerValue Or integerBuffer
            bufferIndex = bufferIndex + 1
        End If
        Return integerValue
    End Function
    ''' <summary>
    ''' Puts the four bytes back in little-endian order, undoing the IEEE_NORMAL word swap, and then
    ''' lets BitConverter decode them.
    ''' </summary>
    Public Function GetSingle(modbusWordOrderSettings As TClientControllerModbusWordOrderSettings) As Single
        Dim bytes(3) As Byte
        If modbusWordOrderSettings = TClientControllerModbusWordOrderSettings.MODBUS_WORD_ORDER_SETTINGS_IEEE_NORMAL Then
            bytes(2) = bufferModbusActiveX.MessageBuffer(bufferIndex)
            bufferIndex = bufferIndex + 1
            bytes(3) = bufferModbusActiveX.MessageBuffer(bufferIndex)
            bufferIndex = bufferIndex + 1
            bytes(0) = bufferModbusActiveX.MessageBuffer(bufferIndex)
            bufferIndex = bufferIndex + 1
            bytes(1) = bufferModbusActiveX.MessageBuffer(bufferIndex)
            bufferIndex = bufferIndex + 1
        Else
            bytes(0) = bufferModbusActiveX.MessageBuffer(bufferIndex)
            bufferIndex = bufferIndex + 1
            bytes(1) = bufferModbusActiveX.MessageBuffer(bufferIndex)
            bufferIndex = bufferIndex + 1
            bytes(2) = bufferModbusActiveX.MessageBuffer(bufferIndex)
            bufferIndex = bufferIndex + 1
            bytes(3) = bufferModbusActiveX.MessageBuffer(bufferIndex)
            bufferIndex = bufferIndex + 1
        End If
        Return BitConverter.ToSingle(bytes, 0)
    End Function
    Public Function GetDouble(modbusWordOrderSettings As TClientControllerModbusWordOrderSettings) As Double
        Dim bytes(7) As Byte
        ' Reading word by word restores the order AddDouble wrote: bytes 6-7 first, then 4-5, 2-3
        ' and 0-1.
        If modbusWordOrderSettings = TClientControllerModbusWordOrderSettings.MODBUS_WORD_ORDER_SETTINGS_IEEE_NORMAL Then
            bytes(6) = bufferModbusActiveX.MessageBuffer(bufferIndex)
            bufferIndex = bufferIndex + 1
            bytes(7) = bufferModbusActiveX.MessageBuffer(bufferIndex)
            bufferIndex = bufferIndex + 1
            bytes(4) = bufferModbusActiveX.MessageBuffer(bufferIndex)
            bufferIndex = bufferIndex + 1
            bytes(5) = bufferModbusActiveX.MessageBuffer(bufferIndex)
            bufferIndex = bufferIndex + 1
            bytes(2) = bufferModbusActiveX.MessageBuffer(bufferIndex)
            bufferIndex = bufferIndex + 1
            bytes(3) = bufferModbusActiveX.MessageBuffer(bufferIndex)
            bufferIndex = bufferIndex + 1
            bytes(0) = bufferModbusActiveX.MessageBuffer(bufferIndex)
            bufferIndex = bufferIndex + 1
            bytes(1) = bufferModbusActiveX.MessageBuffer(bufferIndex)
            bufferIndex = bufferIndex + 1
        Else
            bytes(0) = bufferModbusActiveX.MessageBuffer(bufferIndex)
            bufferIndex = bufferIndex + 1
            bytes(1) = bufferModbusActiveX.MessageBuffer(bufferIndex)
            bufferIndex = bufferIndex + 1
            bytes(2) = bufferModbusActiveX.MessageBuffer(bufferIndex)
            bufferIndex = bufferIndex + 1
            bytes(3) = bufferModbusActiveX.MessageBuffer(bufferIndex)
            bufferIndex = bufferIndex + 1
            bytes(4) = bufferModbusActiveX.MessageBuffer(bufferIndex)
            bufferIndex = bufferIndex + 1
            bytes(5) = bufferModbusActiveX.MessageBuffer(bufferIndex)
            bufferIndex = bufferIndex + 1
            bytes(6) = bufferModbusActiveX.MessageBuffer(bufferIndex)
            bufferIndex = bufferIndex + 1
            bytes(7) = bufferModbusActiveX.MessageBuffer(bufferIndex)
            bufferIndex = bufferIndex + 1
        End If
        Return BitConverter.ToDouble(bytes, 0)
    End Function
    ''' <summary>
    ''' Reads one value of the given type at the current offset and appends it to messageBuffer.
    ''' Booleans share the 2-byte 8-bit slot. A type not listed here, such as the coil type, reads
    ''' nothing and leaves the offset unchanged.
    ''' </summary>
    Public Sub GetValue(dataDescriptorDataType As TDataDescriptorDataType, ByRef messageBuffer As CTestCoordinatorMessageBuffer, modbusWordOrderSettings As TClientControllerModbusWordOrderSettings)
        Select Case dataDescriptorDataType
            Case TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_TUSIGN8, TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_TBOOLEAN
                messageBuffer.Add8BitToMessageBuffer(Get8Bit(modbusWordOrderSettings))
            Case TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_TUSIGN16
                messageBuffer.Add16BitToMessageBuffer(Get16Bit(modbusWordOrderSettings))
            Case TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_TUSIGN32
                messageBuffer.Add32BitToMessageBuffer(Get32Bit(modbusWordOrderSettings))
            Case TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_TFLOAT
                messageBuffer.AddSingleToMessageBuffer(GetSingle(modbusWordOrderSettings))
            Case TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_TDOUBLE
                messageBuffer.AddDoubleToMessageBuffer(GetDouble(modbusWordOrderSettings))
        End Select
    End Sub
    ''' <summary>
    ''' Appends the state of one coil, chosen by its number. The data type argument is not used.
    ''' </summary>
    Public Sub GetValues(dataDescriptorDataType As TDataDescriptorDataType, ByRef messageBuffer As CTestCoordinatorMessageBuffer, counter As Byte)
        messageBuffer.AddCoilsToMessageBuffer(GetCoils(counter))
    End Sub
    ''' <summary>
    ''' Tests the bit chosen by the mask bufferCoilIndex in the current byte, then doubles the mask.
    ''' After bit 7 (mask 128) the mask wraps to 1 and the offset steps to the next byte.
    ''' </summary>
    Private Function GetCoil() As Byte
        Dim coilValue As Byte
        coilValue = bufferModbusActiveX.MessageBuffer(bufferIndex)
        If (coilValue And bufferCoilIndex) Then
            coilValue = 1
        Else
            coilValue = 0
        End If
        bufferCoilIndex = bufferCoilIndex * 2
        If bufferCoilIndex = 256 Then
            bufferCoilIndex = 1
            bufferIndex += 1
        End If
        Return coilValue
    End Function
    ''' <summary>
    ''' Returns one whole packed coil byte and moves the offset by 1.
    ''' </summary>
    Private Function GetCoilBytes() As Byte
        Dim coilValue As Byte
        coilValue = bufferModbusActiveX.MessageBuffer(bufferIndex)
        bufferIndex += 1
        Return coilValue
    End Function
    Private Function GetCoils(counter As Byte) As Byte ' returns value for counter 
        Dim coilValue As Byte
        ' Coil n is bit n Mod 8 of byte n \ 8, counted from the current offset.
        coilValue = bufferModbusActiveX.MessageBuffer(bufferIndex + counter \ 8)
        ' For example, counter 10 reads the byte at bufferIndex + 1 and tests mask 4. The offset
        ' itself does not move.
        If (coilValue And (1 << (counter Mod 8))) = 0 Then
            coilValue = 0
        Else
            coilValue = 1
        End If
        Return coilValue
    End Function
    ''' <summary>
    ''' Starts at offset 0 with the coil mask at 1.
    ''' </summary>
    Public Sub New(modbusActiveX As AxModbusActiveXLib.AxModbusActiveX)
        bufferModbusActiveX = modbusActiveX
        bufferIndex = 0
        bufferCoilIndex = 1
    End Sub
    ''' <summary>
    ''' Round-trips one value of each type through MessageBuffer, first with IEEE_NORMAL and then
    ''' with IEEE_REVERSED. testresult ends as 0 or as the number, 1 to 10, of the first check that
    ''' failed; checks after a failure are skipped. The result is not returned, and MessageBuffer is
    ''' overwritten from byte 0.
    ''' </summary>
    Public Sub test()
        Dim testresult As Integer = 0
        Dim singleValue As Single
        Dim doubleValue As Double
        bufferIndex = 0
        Me.Add8Bit(78)
        Me.Add16Bit(6526)
        Me.Add32Bit(67896, TClientControllerModbusWordOrderSettings.MODBUS_WORD_ORDER_SETTINGS_IEEE_NORMAL)
        Me.AddSingle(7.89123F, TClientControllerModbusWordOrderSettings.MODBUS_WORD_ORDER_SETTINGS_IEEE_NORMAL)
        Me.AddDouble(89.98123, TClientControllerModbusWordOrderSettings.MODBUS_WORD_ORDER_SETTINGS_IEEE_NORMAL)

        ' Rewinds so the reads begin at the first value written.
        bufferIndex = 0
        If testresult = 0 Then
            If Not Me.Get8Bit(TClientControllerModbusWordOrderSettings.MODBUS_WORD_ORDER_SETTINGS_IEEE_NORMAL) = 78 Then
                testresult = 1
            End If
        End If
        If testresult = 0 Then
            If Not Me.Get16Bit(TClientControllerModbusWordOrderSettings.MODBUS_WORD_ORDER_SETTINGS_IEEE_NORMAL) = 6526 Then
                testresult = 2
            End If
        End If
        If testresult = 0 Then
            If Not Me.Get32Bit(TClientControllerModbusWordOrderSettings.MODBUS_WORD_ORDER_SETTINGS_IEEE_NORMAL) = 67896 Then
                testresult = 3
            End If
        End If
        If testresult = 0 Then
            singleValue = Me.GetSingle(TClientControllerModbusWordOrderSettings.MODBUS_WORD_ORDER_SETTINGS_IEEE_NORMAL)
            If Not (Maths_Functions_CheckFloatingPointNearlyEqual(singleValue, 7.89123)) Then
                testresult = 4
            End If
        End If
        If testresult = 0 Then
            doubleValue = Me.GetDouble(TClientControllerModbusWordOrderSettings.MODBUS_WORD_ORDER_SETTINGS_IEEE_NORMAL)
            If Not (Maths_Functions_CheckFloatingPointNearlyEqual(doubleValue, 89.98123)) Then
                testresult = 5
            End If
        End If
        ' Rewrites the same values from offset 0 with the other word order. The 8- and 16-bit
        ' values come out the same under either setting.
        bufferIndex = 0
        Me.Add8Bit(78)
        Me.Add16Bit(6526)
        Me.Add32Bit(67896, TClientControllerModbusWordOrderSettings.MODBUS_WORD_ORDER_SETTINGS_IEEE_REVERSED)
        Me.AddSingle(7.89123F, TClientControllerModbusWordOrderSettings.MODBUS_WORD_ORDER_SETTINGS_IEEE_REVERSED)
        Me.AddDouble(89.98123, TClientControllerModbusWordOrderSettings.MODBUS_WORD_ORDER_SETTINGS_IEEE_REVERSED)
        bufferIndex = 0
        If testresult = 0 Then
            If Not Me.Get8Bit(TClientControllerModbusWordOrderSettings.MODBUS_WORD_ORDER_SETTINGS_IEEE_REVERSED) = 78 Then
                testresult = 6
            End If
        End If
        If testresult = 0 Then
            If Not Me.Get16Bit(TClientControllerModbusWordOrderSettings.MODBUS_WORD_ORDER_SETTINGS_IEEE_REVERSED) = 6526 Then
                testresult = 7
            End If
        End If
        If testresult = 0 Then
            If Not Me.Get32Bit(TClientControllerModbusWordOrderSettings.MODBUS_WORD_ORDER_SETTINGS_IEEE_REVERSED) = 67896 Then
                testresult = 8
            End If
        End If
        If testresult = 0 Then
            singleValue = Me.GetSingle(TClientControllerModbusWordOrderSettings.MODBUS_WORD_ORDER_SETTINGS_IEEE_REVERSED)
            If Not (Maths_Functions_CheckFloatingPointNearlyEqual(singleValue, 7.89123)) Then
                testresult = 9
            End If
        End If
        If testresult = 0 Then
            doubleValue = Me.GetDouble(TClientControllerModbusWordOrderSettings.MODBUS_WORD_ORDER_SETTINGS_IEEE_REVERSED)
            If Not (Maths_Functions_CheckFloatingPointNearlyEqual(doubleValue, 89.98123)) Then
                testresult = 10
            End If
        End If
    End Sub
End Class
