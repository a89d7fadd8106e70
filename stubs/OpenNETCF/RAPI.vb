''' Stand-in for OpenNETCF.Desktop.Communication (RAPI / ActiveSync), standing for a docked Windows
''' Mobile device. The device is a folder on this machine named by the environment variable
''' BRIVATOR_DEVICE_DIR: a device path such as "\My Documents\BrivaTor\BrivaTor.sdf" lies below that
''' folder, and the device counts as docked while the folder exists.
Imports System
Imports System.IO
Imports System.Threading

Namespace OpenNETCF.Desktop.Communication

    ''' <summary>
    ''' Remote access to the docked device's file system.
    ''' </summary>
    Public Class RAPI

#Region " Types "

        ''' <summary>
        ''' Attributes of a device file, as Windows numbers them. A folder carries
        ''' FILE_ATTRIBUTE_DIRECTORY and a plain file FILE_ATTRIBUTE_NORMAL, each with any other flag
        ''' it has (a name starting with "." is hidden here).
        ''' </summary>
        Public Enum RAPIFileAttributes As Integer
            FILE_ATTRIBUTE_DIRECTORY = &H10
            FILE_ATTRIBUTE_NORMAL = &H80
        End Enum

#End Region

#Region " Fields "

        ''' <summary>Name of the environment variable that names the device folder.</summary>
        Friend Const DeviceDirVariable As String = "BRIVATOR_DEVICE_DIR"

        Private m_blnConnected As Boolean = False
        Private ReadOnly m_objActiveSync As New ActiveSync

#End Region

#Region " Connection "

        ''' <summary>
        ''' True only while the device is docked and after Connect() was called.
        ''' </summary>
        Public ReadOnly Property Connected() As Boolean
            Get
                If Not IsDocked() Then m_blnConnected = False
                Return m_blnConnected
            End Get
        End Property

        ''' <summary>
        ''' Connects when the device is docked; otherwise does nothing and Connected stays False.
        ''' </summary>
        Public Sub Connect()
            m_blnConnected = IsDocked()
        End Sub

        ''' <summary>
        ''' Docking notices (Active / Disconnect), raised from a background poll of the device folder.
        ''' </summary>
        Public ReadOnly Property ActiveSync() As ActiveSync
            Get
                Return m_objActiveSync
            End Get
        End Property

#End Region

#Region " Device files "

        ''' <summary>
        ''' True when a file or folder exists at the device path.
        ''' </summary>
        Public Function DeviceFileExists(ByVal strDevicePath As String) As Boolean
            If Not IsDocked() Then Return False
            Dim strLocal As String = MapDevicePath(strDevicePath)
            Return File.Exists(strLocal) OrElse Directory.Exists(strLocal)
        End Function

        ''' <summary>
        ''' Creates a folder on the device.
        ''' </summary>
        Public Sub CreateDeviceDirectory(ByVal strDevicePath As String)
            CheckDocked()
            Directory.CreateDirectory(MapDevicePath(strDevicePath))
        End Sub

        ''' <summary>
        ''' Lists the files and folders matching a pattern such as "\dir\*.*". Returns Nothing when
        ''' the folder does not exist.
        ''' </summary>
        Public Function EnumFiles(ByVal strFileName As String) As FileList
            If Not IsDocked() Then Return Nothing
            Dim intSplit As Integer = strFileName.LastIndexOf("\"c)
            Dim strDir As String = MapDevicePath(strFileName.Substring(0, intSplit + 1))
            Dim strPattern As String = strFileName.Substring(intSplit + 1)
            If Not Directory.Exists(strDir) Then Return Nothing

            Dim objList As New FileList
            Dim strEntries() As String = Directory.GetFileSystemEntries(strDir, strPattern)
            Array.Sort(strEntries, StringComparer.Ordinal)
            For Each strEntry As String In strEntries
                objList.Add(New FileInformation(Path.GetFileName(strEntry), File.GetLastWriteTime(strEntry)))
            Next
            Return objList
        End Function

        ''' <summary>
        ''' Gives the attributes of a folder or file, such as FILE_ATTRIBUTE_DIRECTORY with the hidden
        ''' flag for a folder named ".old".
        ''' </summary>
        Public Function GetDeviceFileAttributes(ByVal strDevicePath As String) As RAPIFileAttributes
            CheckDocked()
            Dim strLocal As String = MapDevicePath(strDevicePath)
            If Directory.Exists(strLocal) OrElse File.Exists(strLocal) Then Return CType(File.GetAttributes(strLocal), RAPIFileAttributes)
            Throw New ApplicationException("Could not find the device file " & strDevicePath)
        End Function

        ''' <summary>
        ''' Copies a device file to the PC. The copy keeps the file's LastWriteTime.
        ''' </summary>
        Public Sub CopyFileFromDevice(ByVal strLocalFile As String, ByVal strRemoteFile As String, ByVal blnOverwrite As Boolean)
            CheckDocked()
            File.Copy(MapDevicePath(strRemoteFile), MapPCPath(strLocalFile), blnOverwrite)
        End Sub

        ''' <summary>
        ''' Copies a PC file to the device. The copy keeps the file's LastWriteTime.
        ''' </summary>
        Public Sub CopyFileToDevice(ByVal strLocalFile As String, ByVal strRemoteFile As String, ByVal blnOverwrite As Boolean)
            CheckDocked()
            File.Copy(MapPCPath(strLocalFile), MapDevicePath(strRemoteFile), blnOverwrite)
        End Sub

        ''' <summary>
        ''' Copies one device file to another device path, creating the target folder where missing.
        ''' </summary>
        Public Sub CopyFileOnDevice(ByVal strExistingFile As String, ByVal strNewFile As String, ByVal blnOverwrite As Boolean)
            CheckDocked()
            Dim strTarget As String = MapDevicePath(strNewFile)
            Directory.CreateDirectory(Path.GetDirectoryName(strTarget))
            File.Copy(MapDevicePath(strExistingFile), strTarget, blnOverwrite)
        End Sub

#End Region

#Region " Device folder "

        ''' <summary>
        ''' True while the folder named by BRIVATOR_DEVICE_DIR exists.
        ''' </summary>
        Friend Shared Function IsDocked() As Boolean
            Dim strRoot As String = Environment.GetEnvironmentVariable(DeviceDirVariable)
            Return Not String.IsNullOrEmpty(strRoot) AndAlso Directory.Exists(strRoot)
        End Function

        Private Shared Sub CheckDocked()
            If Not IsDocked() Then Throw New ApplicationException("The device is not connected.")
        End Sub

        ''' <summary>
        ''' Maps a device path ("\dir\file", backslashes) to the matching path below the device folder.
        ''' </summary>
        Private Shared Function MapDevicePath(ByVal strDevicePath As String) As String
            Dim strRoot As String = Environment.GetEnvironmentVariable(DeviceDirVariable)
            Dim strRelative As String = strDevicePath.Replace("\"c, "/"c).Trim("/"c)
            Return Path.Combine(strRoot, strRelative.Replace("/"c, Path.DirectorySeparatorChar))
        End Function

        ''' <summary>
        ''' PC paths may be written Windows-style; backslashes are taken as folder separators.
        ''' </summary>
        Private Shared Function MapPCPath(ByVal strLocalPath As String) As String
            Return strLocalPath.Replace("\"c, Path.DirectorySeparatorChar)
        End Function

#End Region

    End Class

    ''' <summary>
    ''' ActiveSync docking notices. A background thread polls the device folder about every 500 ms and
    ''' raises Active when it appears and Disconnect when it goes. The first poll after a handler is
    ''' attached to Active raises Active if the device is already docked. Events are raised on that
    ''' background thread.
    ''' </summary>
    Public Class ActiveSync

#Region " Fields "

        Public Delegate Sub ActiveHandler()
        Public Delegate Sub DisconnectHandler()

        Private Const m_intPollMs As Integer = 500
        Private ReadOnly m_objLock As New Object
        Private m_dlgActive As ActiveHandler
        Private m_dlgDisconnect As DisconnectHandler
        Private m_blnWasDocked As Boolean = False
        Private m_blnAnnounce As Boolean = False
        Private m_thrPoll As Thread

#End Region

        Friend Sub New()
        End Sub

#Region " Events "

        ''' <summary>
        ''' Raised when the device is docked (and on the first poll after attaching, if docked).
        ''' </summary>
        Public Custom Event Active As ActiveHandler
            AddHandler(ByVal value As ActiveHandler)
                SyncLock m_objLock
                    m_dlgActive = CType([Delegate].Combine(m_dlgActive, value), ActiveHandler)
                    m_blnAnnounce = True
                End SyncLock
                StartPolling()
            End AddHandler
            RemoveHandler(ByVal value As ActiveHandler)
                SyncLock m_objLock
                    m_dlgActive = CType([Delegate].Remove(m_dlgActive, value), ActiveHandler)
                End SyncLock
            End RemoveHandler
            RaiseEvent()
                Dim dlgActive As ActiveHandler = m_dlgActive
                If dlgActive IsNot Nothing Then dlgActive.Invoke()
            End RaiseEvent
        End Event

        ''' <summary>
        ''' Raised when the docked device goes away.
        ''' </summary>
        Public Custom Event Disconnect As DisconnectHandler
            AddHandler(ByVal value As DisconnectHandler)
                SyncLock m_objLock
                    m_dlgDisconnect = CType([Delegate].Combine(m_dlgDisconnect, value), DisconnectHandler)
                End SyncLock
                StartPolling()
            End AddHandler
            RemoveHandler(ByVal value As DisconnectHandler)
                SyncLock m_objLock
                    m_dlgDisconnect = CType([Delegate].Remove(m_dlgDisconnect, value), DisconnectHandler)
                End SyncLock
            End RemoveHandler
            RaiseEvent()
                Dim dlgDisconnect As DisconnectHandler = m_dlgDisconnect
                If dlgDisconnect IsNot Nothing Then dlgDisconnect.Invoke()
            End RaiseEvent
        End Event

#End Region

#Region " Polling "

        Private Sub StartPolling()
            SyncLock m_objLock
                If m_thrPoll IsNot Nothing Then Return
                m_thrPoll = New Thread(AddressOf Poll)
                m_thrPoll.IsBackground = True
                m_thrPoll.Name = "ActiveSync poll"
                m_thrPoll.Start()
            End SyncLock
        End Sub

        Private Sub Poll()
            Do
                Dim blnDocked As Boolean = RAPI.IsDocked()
                Dim blnRaiseActive As Boolean
                Dim blnRaiseDisconnect As Boolean
                SyncLock m_objLock
                    blnRaiseActive = blnDocked AndAlso (m_blnAnnounce OrElse Not m_blnWasDocked)
                    blnRaiseDisconnect = m_blnWasDocked AndAlso Not blnDocked
                    m_blnAnnounce = False
                    m_blnWasDocked = blnDocked
                End SyncLock
                If blnRaiseActive Then RaiseEvent Active()
                If blnRaiseDisconnect Then RaiseEvent Disconnect()
                Thread.Sleep(m_intPollMs)
            Loop
        End Sub

#End Region

    End Class

End Namespace
