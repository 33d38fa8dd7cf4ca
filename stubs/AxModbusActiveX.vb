' Stand-in for the Modbus master ActiveX control (AxModbusActiveXLib.AxModbusActiveX). There is no
' COM and no serial Modbus line here, so this control acts as one slave kept in memory, with a coil
' table and a register table: writes store, reads return what was stored (0 where nothing was).
Namespace AxModbusActiveXLib

    Public Class AxModbusActiveX
        Inherits System.Windows.Forms.Control
        Implements System.ComponentModel.ISupportInitialize

        ' Result codes as CClientControllerModbus.BuildErrorString reads them.
        Private Const MODBUS_RESULT_OK As Integer = 0
        Private Const MODBUS_RESULT_NO_DEVICE_RESPONSE As Integer = 1
        Private Const MODBUS_RESULT_ILLEGAL_DATA_ADDRESS As Integer = &H8002
        Private Const MODBUS_TABLE_SIZE As Integer = 65536

        Private coils(MODBUS_TABLE_SIZE - 1) As Byte
        ' Two bytes per register, kept as they were written.
        Private registers(2 * MODBUS_TABLE_SIZE - 1) As Byte
        Private buffer(511) As Byte
        Private connected As Boolean

        Public Property OcxState As System.Windows.Forms.AxHost.State
        Public Property BaudRate As Integer
        Public Property ComPort As Short
        Public Property Parity As Short
        Public Property StopBits As Short
        Public Property ByteSize As Short
        Public Property Delay As Short
        Public Property FlowControl As Short
        Public Property TransmissionMode As Short
        Public Property Retries As Short

        Public Property MessageBuffer(ByVal index As Integer) As Byte
            Get
                Return buffer(index)
            End Get
            Set(ByVal value As Byte)
                buffer(index) = value
            End Set
        End Property

        Public Sub OpenConnection(ByVal connectionName As String, ByVal connectionMode As Integer)
            connected = False
        End Sub

        Public Function Connect() As Boolean
            connected = True
            Return connected
        End Function

        Public Sub CloseConnection()
            connected = False
        End Sub

        Public Function ForceSingleCoil(ByVal address As Short, ByVal register As Integer, ByVal value As Integer) As Integer
            ForceSingleCoil = CheckRequest(address, register, 1)
            If ForceSingleCoil = MODBUS_RESULT_OK Then coils(register) = CByte(IIf(value <> 0, 1, 0))
        End Function

        Public Function ForceMultipleCoils(ByVal address As Short, ByVal register As Integer, ByVal count As Short) As Integer
            ForceMultipleCoils = CheckRequest(address, register, count)
            If ForceMultipleCoils = MODBUS_RESULT_OK Then
                For i As Integer = 0 To count - 1
                    coils(register + i) = CByte((buffer(i \ 8) >> (i Mod 8)) And 1)
                Next
            End If
        End Function

        Public Function PresetSingleRegister(ByVal address As Short, ByVal register As Integer) As Integer
            PresetSingleRegister = PresetMultipleRegisters(address, register, 1)
        End Function

        Public Function PresetMultipleRegisters(ByVal address As Short, ByVal register As Integer, ByVal count As Short) As Integer
            PresetMultipleRegisters = CheckRequest(address, register, count)
            If PresetMultipleRegisters = MODBUS_RESULT_OK Then Array.Copy(buffer, 0, registers, 2 * register, 2 * count)
        End Function

        Public Function ReadOutputStatus(ByVal address As Short, ByVal register As Integer, ByVal count As Short) As Integer
            ReadOutputStatus = CheckRequest(address, register, count)
            If ReadOutputStatus = MODBUS_RESULT_OK Then
                Array.Clear(buffer, 0, (count + 7) \ 8)
                For i As Integer = 0 To count - 1
                    buffer(i \ 8) = buffer(i \ 8) Or CByte(coils(register + i) << (i Mod 8))
                Next
            End If
        End Function

        ''' <summary>
        ''' Discrete inputs are answered from the coil table here, so a coil set by ForceSingleCoil
        ''' or ForceMultipleCoils reads back as an input; in Modbus, discrete inputs are a table of
        ''' their own that coil writes do not reach.
        ''' </summary>
        Public Function ReadInputStatus(ByVal address As Short, ByVal register As Integer, ByVal count As Short) As Integer
            ReadInputStatus = ReadOutputStatus(address, register, count)
        End Function

        Public Function ReadOutputRegisters(ByVal address As Short, ByVal register As Integer, ByVal count As Short) As Integer
            ReadOutputRegisters = CheckRequest(address, register, count)
            If ReadOutputRegisters = MODBUS_RESULT_OK Then Array.Copy(registers, 2 * register, buffer, 0, 2 * count)
        End Function

        ''' <summary>
        ''' Input registers likewise share the holding register table here, though Modbus defines
        ''' them as a separate read-only table.
        ''' </summary>
        Public Function ReadInputRegisters(ByVal address As Short, ByVal register As Integer, ByVal count As Short) As Integer
            ReadInputRegisters = ReadOutputRegisters(address, register, count)
        End Function

        Private Function CheckRequest(ByVal address As Short, ByVal register As Integer, ByVal count As Integer) As Integer
            CheckRequest = MODBUS_RESULT_OK
            If Not connected Or address < 1 Or address > 247 Then
                CheckRequest = MODBUS_RESULT_NO_DEVICE_RESPONSE
            ElseIf register < 0 Or register + count > MODBUS_TABLE_SIZE Then
                CheckRequest = MODBUS_RESULT_ILLEGAL_DATA_ADDRESS
            End If
        End Function

        ' A driver has nothing to show while the program runs, so the control starts hidden.
        Public Sub New()
            Visible = False
        End Sub

        Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
        End Sub

    End Class

End Namespace
