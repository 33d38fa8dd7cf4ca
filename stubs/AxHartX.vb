' Stand-in for the HART modem driver ActiveX control (AxHARTXLib.AxHartX). There is no COM and no
' HART modem here, so this control acts as one HART field device kept in memory: under each command
' number it keeps the request bytes last sent with it, and answers reads from them.
Namespace AxHARTXLib

    Public Class AxHartX
        Inherits System.Windows.Forms.Control
        Implements System.ComponentModel.ISupportInitialize

        Private Const HART_DATA_SIZE As Integer = 256
        Private requestData(HART_DATA_SIZE - 1) As Byte
        Private responseData(HART_DATA_SIZE - 1) As Byte
        Private keptRequests As New System.Collections.Generic.Dictionary(Of Integer, Byte())

        Public Property OcxState As System.Windows.Forms.AxHost.State
        Public Property cComPort As Integer
        Public Property cAddrMode As Integer
        Public Property cComMode As Integer
        Public Property cComError As Integer
        Public Property xReqLen As Integer
        Public Property cBusy As Integer
        Public Property cComResult As Integer
        Public Property cResponse1 As Integer
        Public Property cComState As Integer

        Public Property xReqData(ByVal index As Integer) As Byte
            Get
                Return requestData(index)
            End Get
            Set(ByVal value As Byte)
                requestData(index) = value
            End Set
        End Property

        Public ReadOnly Property xRespData(ByVal index As Integer) As Byte
            Get
                Return responseData(index)
            End Get
        End Property

        ' Assigning a command number sends that command with the first xReqLen request bytes.
        Public WriteOnly Property cDoCommand As Short
            Set(ByVal commandNumber As Short)
                Dim request(xReqLen - 1) As Byte
                Dim kept() As Byte = Nothing

                Array.Copy(requestData, request, xReqLen)
                If Not keptRequests.TryGetValue(commandNumber, kept) Then kept = New Byte() {}
                cComResult = 0
                If cComState <> 1 Then
                    cComResult = 2
                ElseIf request.Length >= kept.Length Then
                    keptRequests(commandNumber) = request
                    request.CopyTo(responseData, 0)
                ElseIf StartsWith(kept, request) Then
                    kept.CopyTo(responseData, 0)
                Else
                    cComResult = 1
                    cResponse1 = 2
                End If
            End Set
        End Property

        Private Shared Function StartsWith(ByVal kept() As Byte, ByVal request() As Byte) As Boolean
            For i As Integer = 0 To request.Length - 1
                If kept(i) <> request(i) Then Return False
            Next
            Return True
        End Function

        Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
        End Sub

    End Class

End Namespace
