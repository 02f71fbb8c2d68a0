Public Class NetworkShare
    <Runtime.InteropServices.DllImport("Mpr.dll", EntryPoint:="WNetUseConnection")>
    Private Shared Function WNetUseConnection(ByVal hwndOwner As IntPtr, ByVal lpNetResource As NetResource, ByVal lpPassword As String, ByVal lpUserID As String, ByVal dwFlags As Integer, ByVal lpAccessName As String, ByVal lpBufferSize As String, ByVal lpResult As String) As Integer
    End Function

    <Runtime.InteropServices.DllImport("Mpr.dll", EntryPoint:="WNetCancelConnection")>
    Private Shared Function WNetCancelConnection(ByVal lpName As String, ByVal fForce As Boolean) As Integer
    End Function

    Private Const RESOURCETYPE_DISK As Int32 = 1
    Private Const CONNECT_UPDATE_PROFILE As Int32 = 1
    Private Const NO_ERROR As Int32 = 0

    Private Const ERROR_ACCESS_DENIED As Int32 = 5
    Private Const ERROR_ALREADY_ASSIGNED As Int32 = 85
    Private Const ERROR_BAD_DEVICE As Int32 = 1200
    Private Const ERROR_BAD_NET_NAME As Int32 = 67
    Private Const ERROR_BAD_PROVIDER As Int32 = 1204
    Private Const ERROR_CANCELLED As Int32 = 1223
    Private Const ERROR_EXTENDED_ERROR As Int32 = 1208
    Private Const ERROR_INVALID_ADDRESS As Int32 = 487
    Private Const ERROR_INVALID_PARAMETER As Int32 = 87
    Private Const ERROR_INVALID_PASSWORD As Int32 = 1216
    Private Const ERROR_MORE_DATA As Int32 = 234
    Private Const ERROR_NO_MORE_ITEMS As Int32 = 259
    Private Const ERROR_NO_NET_OR_BAD_PATH As Int32 = 1203
    Private Const ERROR_NO_NETWORK As Int32 = 1222
    Private Const ERROR_SESSION_CREDENTIAL_CONFLICT As Int32 = 1219
    Private Const ERROR_BAD_PROFILE As Int32 = 1206
    Private Const ERROR_CANNOT_OPEN_PROFILE As Int32 = 1205
    Private Const ERROR_DEVICE_IN_USE As Int32 = 2404
    Private Const ERROR_NOT_CONNECTED As Int32 = 2250
    Private Const ERROR_OPEN_FILES As Int32 = 2401

    <Runtime.InteropServices.StructLayout(Runtime.InteropServices.LayoutKind.Sequential)>
    Private Class NetResource
        Public dwScope As Integer = 0
        Public dwType As Integer = 0
        Public dwDisplayType As Integer = 0
        Public dwUsage As Integer = 0
        Public lpLocalName As String = a.l.찾()
        Public lpRemoteName As String = a.l.찾()
        Public lpComment As String = a.l.찾()
        Public lpProvider As String = a.l.찾()
    End Class

    Private Structure ErrorEntry
        Public Number As Integer
        Public Message As String

        Public Sub New(ByVal number As Integer, ByVal message As String)
            Me.Number = number
            Me.Message = message
        End Sub
    End Structure

    Private Shared errorList As ErrorEntry() = {
        New ErrorEntry(ERROR_ACCESS_DENIED, a.l.쯵쯨),
        New ErrorEntry(ERROR_ALREADY_ASSIGNED, a.l.쯵찲),
        New ErrorEntry(ERROR_BAD_DEVICE, a.l.쯵챕),
        New ErrorEntry(ERROR_BAD_NET_NAME, a.l.쯵찷),
        New ErrorEntry(ERROR_BAD_PROVIDER, a.l.쯵챍),
        New ErrorEntry(ERROR_CANCELLED, a.l.쯵찁),
        New ErrorEntry(ERROR_EXTENDED_ERROR, a.l.쯵찓),
        New ErrorEntry(ERROR_INVALID_ADDRESS, a.l.쯵찈),
        New ErrorEntry(ERROR_INVALID_PARAMETER, a.l.쯵챖),
        New ErrorEntry(ERROR_INVALID_PASSWORD, a.l.쯵찾),
        New ErrorEntry(ERROR_MORE_DATA, a.l.쯵챘),
        New ErrorEntry(ERROR_NO_MORE_ITEMS, a.l.쯵찅),
        New ErrorEntry(ERROR_NO_NET_OR_BAD_PATH, a.l.쯵찘),
        New ErrorEntry(ERROR_NO_NETWORK, a.l.쯵찣),
        New ErrorEntry(ERROR_BAD_PROFILE, a.l.쯵쯧),
        New ErrorEntry(ERROR_CANNOT_OPEN_PROFILE, a.l.쯵참),
        New ErrorEntry(ERROR_DEVICE_IN_USE, a.l.쯵챜),
        New ErrorEntry(ERROR_EXTENDED_ERROR, a.l.쯵찓),
        New ErrorEntry(ERROR_NOT_CONNECTED, a.l.쯵챚),
        New ErrorEntry(ERROR_OPEN_FILES, a.l.쯵찚),
        New ErrorEntry(ERROR_SESSION_CREDENTIAL_CONFLICT, a.l.쯵찍)}

    ''' <summary>
    ''' Creates a network connection to a shared device, such as a drive or printer.
    ''' </summary>
    ''' <param name="remoteUNC">The remote name of the device.</param>
    ''' <param name="username">The user name to use when connecting.</param>
    ''' <param name="password">The password to use when connecting.</param>
    ''' <returns>Return value is a string that describes any error that occurs.</returns>
    Public Shared Function ConnectToRemote(remoteUNC As String, username As String, password As String) As String
        Dim resource As New NetResource()
        resource.dwType = RESOURCETYPE_DISK
        resource.lpRemoteName = remoteUNC

        Dim result As Integer = WNetUseConnection(IntPtr.Zero, resource, password, username, 0, Nothing, Nothing, Nothing)

        ' If NoError
        If result = NO_ERROR Then
            Return Nothing
        Else
            Return GetNetErrorMessage(result)
        End If
    End Function

    ''' <summary>
    ''' Cancels an existing network connection. You can also call this function to remove remembered network connections that are not currently connected.
    ''' </summary>
    ''' <param name="remoteUNC">Specifies the name of either the redirected local device or the remote network resource to disconnect from.</param>
    ''' <param name="force">This parameter controls whether the disconnection should occur if there are open files or jobs on the connection. If this parameter is FALSE, the function fails if there are open files or jobs.</param>
    ''' <returns>Return value is a string that describes any error that occurs.</returns>
    Public Shared Function DisconnectRemote(remoteUNC As String, force As Boolean) As String
        Dim x As Integer = WNetCancelConnection(remoteUNC, force)

        ' If NoError
        If x = 0 Then
            Return Nothing
        Else
            Return GetNetErrorMessage(x)
        End If
    End Function

    Private Shared Function GetNetErrorMessage(ByVal errorCode As Integer) As String
        For Each entry As ErrorEntry In errorList
            If entry.Number = errorCode Then
                Return entry.Message
            End If
        Next

        Return a.l.쯵챏 & errorCode
    End Function
End Class
