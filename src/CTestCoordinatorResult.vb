' Holds one value from the test coordinator as a tagged record, where dataType names which typed
' field is current and only that field is meaningful. The AddResult overloads and
' AddAndConvertStringResult each set one field and the tag together. They do not clear the other
' fields, so values from earlier calls can remain there. GetResultText turns the current field
' into text, and SetBitValue narrows an 8- or 16-bit value to one chosen bit.
Option Strict On
Option Explicit On

Public Class CTestCoordinatorResult
    ''' <summary>
    ''' Tag that selects the live field; it is UNKNOWN after New and after a failed conversion.
    ''' </summary>
    Public dataType As TDataDescriptorDataType
    Public dataTUSIGN8 As Byte
    Public dataTUSIGN16 As UShort
    Public dataTUSIGN32 As UInteger
    Public dataTFLOAT As Single
    Public dataTDOUBLE As Double
    Public dataSTRING As String

    Public Sub AddResult(ByVal value As Byte)
        dataTUSIGN8 = value
        dataType = TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_TUSIGN8
    End Sub

    Public Sub AddResult(ByVal value As UShort)
        dataTUSIGN16 = value
        dataType = TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_TUSIGN16
    End Sub

    Public Sub AddResult(ByVal value As UInteger)
        dataTUSIGN32 = value
        dataType = TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_TUSIGN32
    End Sub

    Public Sub AddResult(ByVal value As Single)
        dataTFLOAT = value
        dataType = TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_TFLOAT
    End Sub

    Public Sub AddResult(ByVal value As Double)
        dataTDOUBLE = value
        dataType = TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_TDOUBLE
    End Sub

    ''' <summary>
    ''' Only the reference is stored; the ByRef parameter is never assigned, so the caller's
    ''' variable is unchanged.
    ''' </summary>
    Public Sub AddResult(ByRef value As String)
        dataSTRING = value
        dataType = TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_STRING
    End Sub

    ''' <summary>
    ''' Parses text into the field for the given type with Visual Basic conversions; for example,
    ''' "300" with TUSIGN16 stores 300. A coil is stored and tagged as TUSIGN8. A type not listed
    ''' leaves both fields and tag unchanged.
    ''' </summary>
    Public Sub AddAndConvertStringResult(ByRef value As String, ByVal type As TDataDescriptorDataType)
        ' If the text is not a number or is out of range, such as "300" for TUSIGN8, the
        ' conversion throws before the assignment. The field then keeps its old value and only the
        ' tag becomes UNKNOWN.
        Try
            Select Case type
                Case TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_TUSIGN8, TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_COIL
                    dataTUSIGN8 = CByte(value)
                    dataType = TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_TUSIGN8
                Case TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_TUSIGN16
                    dataTUSIGN16 = CUShort(value)
                    dataType = TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_TUSIGN16
                Case TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_TUSIGN32
                    dataTUSIGN32 = CUInt(value)
                    dataType = TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_TUSIGN32
                Case TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_TFLOAT
                    dataTFLOAT = CSng(value)
                    dataType = TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_TFLOAT
                Case TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_TDOUBLE
                    dataTDOUBLE = CDbl(value)
                    dataType = TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_TDOUBLE
                Case TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_STRING
                    dataSTRING = value
                    dataType = TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_STRING
            End Select
        Catch
            dataType = TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_UNKNOWN
        End Try

    End Sub

    Public Sub New()
        dataType = TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_UNKNOWN
        dataTDOUBLE = 0.0
        dataTFLOAT = 0.0
        dataTUSIGN16 = 0
        dataTUSIGN32 = 0
        dataTUSIGN8 = 0
        dataSTRING = ""
    End Sub

    ''' <summary>
    ''' Writes the live field as text into resultText, with a COIL tag sharing the 8-bit branch. For
    ''' UNKNOWN or any other unlisted tag, resultText is left as the caller passed it. Single and
    ''' Double use ToString without a format, so the decimal separator follows the current culture.
    ''' </summary>
    Public Sub GetResultText(ByRef resultText As String)
        Select Case dataType
            Case TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_TUSIGN8, TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_COIL
                resultText = dataTUSIGN8.ToString

            Case TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_TUSIGN16
                resultText = dataTUSIGN16.ToString

            Case TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_TUSIGN32
                resultText = dataTUSIGN32.ToString

            Case TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_TFLOAT
                resultText = dataTFLOAT.ToString

            Case TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_TDOUBLE
                resultText = dataTDOUBLE.ToString

            Case TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_STRING
                resultText = dataSTRING
        End Select
    End Sub

    ''' <summary>
    ''' Replaces an 8- or 16-bit value with 1 if the chosen bit is set and 0 otherwise, keeping the
    ''' tag. For example, bitNumber 3 gives mask 8, and 10 (binary 1010) And 8 is 8, so the value
    ''' becomes 1. Other tags leave the value unchanged.
    ''' </summary>
    Public Sub SetBitValue(ByVal bitNumber As Integer)

        Dim lc As Integer
        Dim bitMask = 1

        ' A bitNumber of 0 or below leaves the mask at 1, so bit 0 is tested.
        If bitNumber > 0 Then
            For lc = 0 To bitNumber - 1
                bitMask *= 2
            Next
        End If
        Select Case dataType
            Case TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_TUSIGN8
                If (dataTUSIGN8 And bitMask) <> 0 Then
                    dataTUSIGN8 = CByte(1)
                Else
                    dataTUSIGN8 = CByte(0)
                End If
            Case TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_TUSIGN16
                If (dataTUSIGN16 And bitMask) <> 0 Then
                    dataTUSIGN16 = CUShort(1)
                Else
                    dataTUSIGN16 = CUShort(0)
                End If
        End Select

    End Sub

End Class
