''' Stand-in for OpenNETCF.Desktop.Communication FileList / FileInformation: the listing of a folder on
''' the docked Windows Mobile device (a folder on this machine, see RAPI.vb).
Imports System
Imports System.Collections.Generic

Namespace OpenNETCF.Desktop.Communication

    ''' <summary>
    ''' Entries of one device folder, as returned by RAPI.EnumFiles.
    ''' </summary>
    Public Class FileList
        Inherits List(Of FileInformation)
    End Class

    ''' <summary>
    ''' One file or folder on the device.
    ''' </summary>
    Public Class FileInformation

        Private ReadOnly m_strFileName As String
        Private ReadOnly m_dtLastWriteTime As DateTime

        Friend Sub New(ByVal strFileName As String, ByVal dtLastWriteTime As DateTime)
            m_strFileName = strFileName
            m_dtLastWriteTime = dtLastWriteTime
        End Sub

        ''' <summary>Bare name of the file or folder (no path).</summary>
        Public ReadOnly Property FileName() As String
            Get
                Return m_strFileName
            End Get
        End Property

        ''' <summary>Last write time, local time.</summary>
        Public ReadOnly Property LastWriteTime() As DateTime
            Get
                Return m_dtLastWriteTime
            End Get
        End Property

    End Class

End Namespace
