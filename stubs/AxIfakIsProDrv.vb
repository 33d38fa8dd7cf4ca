' Stand-in for the Profibus driver ActiveX control (AxIfakIsProDrvLib.AxIfakIsProDrv). There is no
' COM and no Profibus line here, so this control acts as one slave kept in memory: records of bytes
' written by slot and index are kept in a table and read back from it.
Namespace AxIfakIsProDrvLib

    Public Class AxIfakIsProDrv
        Inherits System.Windows.Forms.Control
        Implements System.ComponentModel.ISupportInitialize

        ' Result codes as CClientControllerProfibus.BuildErrorString reads them.
        Private Const PROFIBUS_RESULT_OK As Integer = 0
        Private Const PROFIBUS_RESULT_NOT_OPEN As Integer = 1
        Private Const PROFIBUS_RESULT_NO_RECORD As Integer = 2

        Private records As New System.Collections.Generic.Dictionary(Of Integer, Byte())
        Private driverOpen As Boolean

        Public Property OcxState As System.Windows.Forms.AxHost.State

        Public Function OpenDriver(ByVal comPort As Integer, ByVal baudRate As Integer) As Integer
            driverOpen = True
            Return PROFIBUS_RESULT_OK
        End Function

        Public Sub CloseDriver()
            driverOpen = False
        End Sub

        Public Function WriteRecord(ByVal slot As Byte, ByVal index As Byte, ByVal record() As Byte) As Integer
            If Not driverOpen Then Return PROFIBUS_RESULT_NOT_OPEN
            records(slot * 256 + index) = CType(record.Clone(), Byte())
            Return PROFIBUS_RESULT_OK
        End Function

        Public Function ReadRecord(ByVal slot As Byte, ByVal index As Byte, ByRef record() As Byte) As Integer
            If Not driverOpen Then Return PROFIBUS_RESULT_NOT_OPEN
            If Not records.TryGetValue(slot * 256 + index, record) Then Return PROFIBUS_RESULT_NO_RECORD
            Return PROFIBUS_RESULT_OK
        End Function

        Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
        End Sub

    End Class

End Namespace
