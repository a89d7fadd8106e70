' Keeps the program's connection strings and file paths in public fields and stores them as XML
' through XmlSerializer. The four SaveSettings overloads differ only in which object is written
' (the instance or a passed one) and where it goes (the shared settings file or a given path). The
' two LoadSettings overloads read the same format back. Each call builds its own FileInfo, stream
' and serializer, so the only thing the calls share is the path from SettingsFile.
Imports System.Xml
Imports System.Xml.Serialization
<Serializable()> _
Public Class clsSettings


    ''' <summary>
    ''' XmlSerializer writes each public field as an element. On load the object is constructed
    ''' first, so any field whose element is absent from the XML keeps the initializer value shown
    ''' here.
    ''' </summary>
    Public SQLConnectionString As String = "Data Source=.\SQLEXPRESS; Initial Catalog=BrivaTor; User ID=sa; Password=<password>"
    Public SQLCEConnectionString As String = "Data source=\My Documents\BrivaTor\BrivaTor.sdf"
    Public MobileCEDatabaseFilePath As String = "\My Documents\BrivaTor\BrivaTor.sdf"
    Public MobileCEDatabaseBKFilePath As String = "\My Documents\BrivaTor\Backup\BrivaTor.sdf"
    Public CertDirectory As String = "C:\CertDirectory"

    ''' <summary>
    ''' Because it is Shared and read-only, XmlSerializer skips this property, and the path never
    ''' ends up inside the XML it points to.
    ''' </summary>
    Public Shared ReadOnly Property SettingsFile As String
        Get
            ' Resolves under the shared application data folder, for example
            ' C:\ProgramData\Valtatia\BrivaTor\AppSettings.xml on current Windows. All users
            ' therefore share one settings file.
            Return System.IO.Path.Combine(System.IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "Valtatia\BrivaTor"), "AppSettings.xml")
        End Get
    End Property

    ''' <summary>
    ''' Every failure, such as access denied or a serialization error, is caught and shown in a
    ''' message box.
    ''' </summary>
    Public Sub SaveSettings()
        Try
            Dim settingsFilePath As New IO.FileInfo(SettingsFile)
            ' Builds the whole missing folder chain first, so the FileStream below does not fail
            ' on a machine where the folder was never made.
            If Not settingsFilePath.Directory.Exists Then
                settingsFilePath.Directory.Create()
            End If
            ' FileMode.Create truncates an existing file, so each save replaces the whole document
            ' rather than merging with what was there.
            Using m_Filestream As System.IO.FileStream = New System.IO.FileStream(settingsFilePath.FullName, System.IO.FileMode.Create)
                Dim m_XMLSerializer As New System.Xml.Serialization.XmlSerializer(GetType(clsSettings))
                m_XMLSerializer.Serialize(m_Filestream, Me)
                m_Filestream.Flush()
                m_Filestream.Close()
            End Using
        Catch ex As Exception
            MessageBox.Show("Error Saving Settings. " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Writes objSettings rather than Me to the shared file, so a caller can persist any instance,
    ''' such as one returned by LoadSettings, through one shared call.
    ''' </summary>
    Public Shared Sub SaveSettings(ByVal objSettings As clsSettings)
        Try
            Dim settingsFilePath As New IO.FileInfo(SettingsFile)
            If Not settingsFilePath.Directory.Exists Then
                settingsFilePath.Directory.Create()
            End If
            Using m_Filestream As System.IO.FileStream = New System.IO.FileStream(settingsFilePath.FullName, System.IO.FileMode.Create)
                Dim m_XMLSerializer As New System.Xml.Serialization.XmlSerializer(GetType(clsSettings))
                m_XMLSerializer.Serialize(m_Filestream, objSettings)
                m_Filestream.Flush()
                m_Filestream.Close()
            End Using
        Catch ex As Exception
            MessageBox.Show("Error Saving Settings. " & ex.Message)
        End Try
    End Sub

    Public Sub SaveSettings(ByVal strPath As String)
        Try
            ' FileInfo resolves a relative strPath against the current directory, so
            ' "cfg\AppSettings.xml" lands under wherever the process was started.
            Dim settingsFilePath As New IO.FileInfo(strPath)
            If Not settingsFilePath.Directory.Exists Then
                settingsFilePath.Directory.Create()
            End If
            Using m_Filestream As System.IO.FileStream = New System.IO.FileStream(settingsFilePath.FullName, System.IO.FileMode.Create)
                Dim m_XMLSerializer As New System.Xml.Serialization.XmlSerializer(GetType(clsSettings))
                m_XMLSerializer.Serialize(m_Filestream, Me)
                m_Filestream.Flush()
                m_Filestream.Close()
            End Using
        Catch ex As Exception
            MessageBox.Show("Error Saving Settings. " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Combines the two variations: a caller-supplied object written to a caller-supplied path.
    ''' </summary>
    Public Shared Sub SaveSettings(ByVal objSettings As clsSettings, ByVal strPath As String)
        Try
            Dim settingsFilePath As New IO.FileInfo(strPath)
            If Not settingsFilePath.Directory.Exists Then
                settingsFilePath.Directory.Create()
            End If
            Using m_Filestream As System.IO.FileStream = New System.IO.FileStream(settingsFilePath.FullName, System.IO.FileMode.Create)
                Dim m_XMLSerializer As New System.Xml.Serialization.XmlSerializer(GetType(clsSettings))
                m_XMLSerializer.Serialize(m_Filestream, objSettings)
                m_Filestream.Flush()
                m_Filestream.Close()
            End Using
        Catch ex As Exception
            MessageBox.Show("Error Saving Settings. " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' A missing file and any failure (locked file, malformed XML) both yield a fresh clsSettings
    ''' with the field defaults, so a caller cannot tell a first run from an unreadable file.
    ''' </summary>
    Public Shared Function LoadSettings() As clsSettings
        Try
            Dim settingsFilePath As New IO.FileInfo(SettingsFile)
            ' Creates the folder even when only loading, so a later save into the same location
            ' finds it in place.
            If Not settingsFilePath.Directory.Exists Then
                settingsFilePath.Directory.Create()
            End If

            If settingsFilePath.Exists = True Then
                ' FileMode.Open with no access argument requests read/write access, so a file the
                ' process can only read falls into the Catch and produces defaults.
                Using m_Filestream As System.IO.FileStream = New System.IO.FileStream(settingsFilePath.FullName, System.IO.FileMode.Open)
                    Dim m_XMLSerializer As New System.Xml.Serialization.XmlSerializer(GetType(clsSettings))
                    ' A document whose root element is not clsSettings makes Deserialize throw,
                    ' and the Catch turns that into defaults as well.
                    Dim m_Settings As clsSettings = CType(m_XMLSerializer.Deserialize(m_Filestream), clsSettings)
                    m_Filestream.Close()
                    Return m_Settings
                End Using
            Else
                Return New clsSettings()
            End If
        Catch ex As Exception
            Return New clsSettings()
        End Try
    End Function

    ''' <summary>
    ''' Path-taking form of LoadSettings. Its bare Catch likewise maps every failure to a default
    ''' object.
    ''' </summary>
    Public Shared Function LoadSettings(ByVal strPath As String) As clsSettings
        Try
            Dim settingsFilePath As New IO.FileInfo(strPath)
            If Not settingsFilePath.Directory.Exists Then
                settingsFilePath.Directory.Create()
            End If

            If settingsFilePath.Exists = True Then
                Using m_Filestream As System.IO.FileStream = New System.IO.FileStream(settingsFilePath.FullName, System.IO.FileMode.Open)
                    Dim m_XMLSerializer As New System.Xml.Serialization.XmlSerializer(GetType(clsSettings))
                    Dim m_Settings As clsSettings = CType(m_XMLSerializer.Deserialize(m_Filestream), clsSettings)
                    m_Filestream.Close()
                    Return m_Settings
                End Using
            Else
                Return New clsSettings()
            End If
        Catch
            Return New clsSettings()
        End Try
    End Function


End Class
