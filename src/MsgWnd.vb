' Handles a registered window message on Windows CE, splitting its word parameter into a command
' code and a length, then shows either the text payload or a single status byte in message boxes.
' Every message still goes on to the base handler.
Imports Microsoft.WindowsCE.Forms
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.Windows.Forms

Public Class MsgWnd
    Inherits MessageWindow

    ''' <summary>
    ''' RegisterWindowMessage returns the same id for the same string in every process, so a sender
    ''' that registers this string posts a matching Msg.
    ''' </summary>
    Private WM_RECEIVE_MSG As Integer = CInt(RegisterWindowMessage("WOOSIM_PRT_OK"))
    Private DATA As Integer = &H44
    Private STATUS_ANSWER As Integer = &H53

    <System.Runtime.InteropServices.DllImport("coredll.dll", EntryPoint:="RegisterWindowMessage")> _
    Private Shared Function RegisterWindowMessage(ByVal lpString As String) As UInt32

    End Function

    Protected Overrides Sub WndProc(ByRef msg As Microsoft.WindowsCE.Forms.Message)
        If msg.Msg = WM_RECEIVE_MSG Then
            ' The high 16 bits carry the command and the low 16 bits the length, so WParam
            ' &H440005 gives command &H44 and length 5.
            Dim msg_cmd As Short = CType(msg.WParam.ToInt32() >> 16, Short)
            Dim msg_length As Long = msg.WParam.ToInt32() And 65535

            Dim i As Integer
            If msg_cmd = DATA Then
                MessageBox.Show("DATA")
                Dim recv_data As String = Nothing
                Dim b As Byte() = Encoding.Unicode.GetBytes(Marshal.PtrToStringUni(msg.LParam))
                For i = 0 To CInt(Math.Min(msg_length, b.Length) - 1)
                    recv_data = recv_data & Chr(b(i))
                Next
                MessageBox.Show(recv_data)
            ElseIf msg_cmd = STATUS_ANSWER Then
                MessageBox.Show("STATUS_ANSWER")
                Dim status_data() As Byte = New Byte(CInt(msg_length)) {}
                ' At most one byte is copied, so only status_data(0) is shown.
                Marshal.Copy(msg.LParam, status_data, 0, CInt(Math.Min(msg_length, 1L)))
                MessageBox.Show(Hex(status_data(0)))
            End If
        End If

        MyBase.WndProc(msg)
    End Sub
End Class
