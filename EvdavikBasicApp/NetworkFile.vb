Imports System.IO
Imports System.Security.Cryptography
Imports SysCrpt = System.Security.Cryptography
Imports ICSharpCode.SharpZipLib.GZip
Imports System.ComponentModel

''' <summary>
''' ein Network File ist eine normale Datei mit Sonderbehandlung bei Open und einer Zusatzinformation
''' nämlich dem Zeitpunkt des letzten Schreibens.
''' Wir verweigern das Öffnen der Datei, wenn wir nur Leserechte haben oder wenn der Zeitpunkt des letzen Schreibens neuer
''' ist als dfer beim Open.
''' Local vergeben wir immer Leserechte da es sich um temporre Dateien handeln drfte.
''' </summary>
Public Class NetworkFile
    Implements IBaseStream
    Private m_OpenedReadonly As Boolean
    Private m_lockfile As Boolean
    Private m_currentfile As FileStream
    Private m_TimeOnOpen As Date
    Private m_ReadOnlyRequested As Boolean
    Private m_filename As String
    Private m_mode As FileMode
    ''' <summary>
    ''' This is the ctor doing an initialisation
    ''' </summary>
    ''' <param name="filename">the name to be used here</param>
    ''' <param name="OpenReadOnly">flag if ensured that readonly must be used</param>
    ''' <param name="mode">requested filemode</param>
    ''' <remarks>We need the stream itself whereas the info class do contain to much other things which may
    ''' cause unexpected behavior. FileStream class contains our info class. From there build our timeinfo structure</remarks>
    Public Sub New(ByVal filename As String, ByVal OpenReadOnly As Boolean, ByVal mode As FileMode)
        m_ReadOnlyRequested = OpenReadOnly
        m_filename = filename
        m_mode = mode
        m_currentfile = OpenFileStream()
    End Sub


    Public ReadOnly Property FileName() As String Implements IBaseStream.FileName
        Get
            Return m_filename
        End Get
    End Property

    Public Sub ClearFileName() Implements IBaseStream.ClearFileName
        m_filename = Nothing
    End Sub


    ''' <summary>
    ''' Should be called only once by ctor
    ''' </summary>
    ''' <returns>the stream object</returns>
    ''' <remarks>The FileStream may throw several exceptions FileNotFound and SharingViolation
    ''' In case of sharing violation we try to read again</remarks>
    Protected Function OpenFileStream() As FileStream
        Dim ret As FileStream
        Try
            If m_ReadOnlyRequested Then
                ret = New FileStream(m_filename, m_mode, FileAccess.Read, FileShare.Read)
            Else
                ret = New FileStream(m_filename, m_mode, FileAccess.ReadWrite, FileShare.Read)
            End If
            m_OpenedReadonly = m_ReadOnlyRequested
        Catch ex As Exception
            ret = New FileStream(m_filename, FileMode.Open, FileAccess.Read)
            m_OpenedReadonly = True
        End Try
        Dim info As New FileInfo(m_filename)
        m_TimeOnOpen = info.LastWriteTime
        Return ret
    End Function

    ''' <summary>
    ''' Can this file be saved the task is that other write access will be detected at save and not after that.
    ''' If the File is opened readonly we may not save
    '''	If the file was opened for reading only and a write takes place we refuse to save 
    ''' </summary>
    ''' <returns>true if we can save</returns>
    ''' <remarks> this is called by save. We lock the file until save completed</remarks>
    Public Function CanSave() As Boolean Implements IBaseStream.CanSave
        If m_OpenedReadonly Then
            Evdavik.Message.Str("FileReadonlySave")
            Return False
        Else
            Dim info As New FileInfo(m_currentfile.Name)
            Dim tm As Date = info.LastWriteTime
            If tm > m_TimeOnOpen Then
                Dim ret As DialogResult = Evdavik.Message.Str("FileOpenByOtherUser", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                Return ret <> DialogResult.No
            End If
        End If
        Return True
    End Function

    Public Function CanWrite() As Boolean Implements IBaseStream.CanWrite
        Return m_currentfile IsNot Nothing AndAlso Not m_OpenedReadonly
    End Function

    ''' <summary>
    ''' Open the file with requested attributes and actually the filemode open
    ''' </summary>
    ''' <param name="ForWriting">If opening a file for reading and we do not have the necessary rights throw an exception</param>
    ''' <returns>the stream</returns>
    ''' <remarks>Note if we have readonly access we use commandline never modify the file dsbl the save api</remarks>
    Public Function Open(ByVal ForWriting As Boolean) As System.IO.Stream Implements IBaseStream.Open
        If Not m_currentfile.CanWrite And ForWriting Then
            Throw New InvalidOperationException(Evdavik.GlobalRes.Localized.Strings("FileSaveFailed"))
        End If
        If m_currentfile IsNot Nothing Then m_currentfile.Seek(0, SeekOrigin.Begin)
        Return m_currentfile
    End Function

    Public Sub Close(ByVal bPhysical As Boolean) Implements IBaseStream.Close
        If m_currentfile IsNot Nothing Then
            If bPhysical Then
                m_currentfile.Close()
            Else
                ' dont close nevertheless we must flush the file remaining content currently
                m_currentfile.Flush()
                If m_filename IsNot Nothing Then
                    Dim info As New FileInfo(m_filename)
                    m_TimeOnOpen = info.LastWriteTime
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' if we shortend a file the old info stored at the disk remains unchanged meaning
    ''' we may have a longer file than requested
    ''' we truncate the file to position so the file will writtenPosition-0
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub CutLength() Implements IBaseStream.CutLength
        If m_currentfile IsNot Nothing AndAlso m_currentfile.CanWrite() AndAlso m_currentfile.CanSeek() AndAlso m_currentfile.Position < m_currentfile.Length Then
            m_currentfile.SetLength(m_currentfile.Position)
        End If
    End Sub

End Class ' NetworkFile

Public Class CompressedNetworkFile
    Implements IBaseStream
    ''' <summary>
    ''' Just a container not the base for the access so opening this file does only meet the open/close constructor
    ''' </summary>
    ''' <remarks></remarks>
    Protected m_gzip As Stream
    Protected m_base As IBaseStream


    ''' <summary>
    ''' Standard constructor using the base stream
    ''' </summary>
    ''' <param name="basestream"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal basestream As IBaseStream)
        m_base = basestream
    End Sub

    ''' <summary>
    ''' Access to the compressed file is any write access we reject at open so we do not open compressed file
    ''' readonly but compressed saving still works
    ''' </summary>
    ''' <param name="ForWriting"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Open(ByVal ForWriting As Boolean) As System.IO.Stream Implements IBaseStream.Open
        Debug.Assert(m_gzip Is Nothing, "Previous stream not closed")
        Dim output As Stream = m_base.Open(ForWriting)
        If ForWriting Then m_gzip = New GZipOutputStream(output) Else m_gzip = New GZipInputStream(output)
        Return m_gzip
    End Function


    ''' <summary>
    ''' open compressed a stream given 
    ''' </summary>
    ''' <param name="stream"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function CompressedStream(ByVal stream As Stream) As Stream
        Return New GZipOutputStream(stream)
    End Function

    Public Sub Close(ByVal bPhysical As Boolean) Implements IBaseStream.Close
        If m_gzip IsNot Nothing Then
            If TypeOf m_gzip Is GZipOutputStream Then
                m_gzip.Flush()
                CType(m_gzip, GZipOutputStream).Finish()
            Else

            End If
            m_gzip = Nothing
        End If
        m_base.Close(bPhysical)
    End Sub

    Public Function CanSave() As Boolean Implements IBaseStream.CanSave
        Return m_base.CanSave
    End Function

	Public Function CanWrite() As Boolean Implements IBaseStream.CanWrite
		Return m_base.CanWrite
	End Function

    Public ReadOnly Property FileName() As String Implements IBaseStream.FileName
        Get
            Return m_base.FileName
        End Get
    End Property

    Public Sub ClearFileName() Implements IBaseStream.ClearFileName
		m_base.ClearFileName
    End Sub


	''' <summary>
	''' forward the pos reset to the base class
	''' </summary>
	''' <remarks></remarks>
	Public Sub CutLength() Implements IBaseStream.CutLength
		m_base.CutLength()
	End Sub
End Class

Public Class EncryptedNetworkFile
    Implements IBaseStream
    ''' <summary>
    ''' Just a container not the base for the access so opening this file does only meet the open/close constructor
    ''' </summary>
    ''' <remarks></remarks>
    Protected m_crpt As CryptoStream
    Protected m_base As IBaseStream


    ''' <summary>
    ''' Standard constructor using the base stream
    ''' </summary>
    ''' <param name="basestream"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal basestream As IBaseStream)
        m_base = basestream
    End Sub
    ' just some defined pwd and key
    ' the key a byte array of 16 * 8 bits (placeholder, supply the real key)
    Public Shared rijnKey() As Byte = { _
     &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, _
     &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0}


    ' the initialization vector 16 *  8 bits
    Public Shared rijnIV() As Byte = { _
     &HD8, &HB8, &HA4, &H32, &HB3, &HCE, &HBE, &HE4, _
     &H2D, &H1A, &H52, &H81, &HBC, &H8B, &H34, &H6F}

    ''' <summary>
    ''' Access to the compressed file is any write access we reject at open so we do not open crypted file
    ''' readonly but compressed saving still works
    ''' </summary>
    ''' <param name="ForWriting"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Open(ByVal ForWriting As Boolean) As System.IO.Stream Implements IBaseStream.Open
        Debug.Assert(m_crpt Is Nothing, "Previous stream not closed")
        Dim output As Stream = m_base.Open(ForWriting)
        Dim prov As New SysCrpt.RijndaelManaged
        Dim pHead() As Byte = {&H48, &H50, &H30, &H30, &H30, &H30, &H30, &H30}
        Dim head(7) As Byte
        If ForWriting Then
            output.Write(pHead, 0, 8)
            m_crpt = New CryptoStream(output, prov.CreateEncryptor(rijnKey, rijnIV), CryptoStreamMode.Write)
        Else
            output.Read(head, 0, 8)
            m_crpt = New CryptoStream(output, prov.CreateDecryptor(rijnKey, rijnIV), CryptoStreamMode.Read)
        End If
        Return m_crpt
    End Function



    Public Sub Close(ByVal bPhysical As Boolean) Implements IBaseStream.Close
        If m_crpt IsNot Nothing Then
            Try
                m_crpt.FlushFinalBlock()
            Catch ex As Exception When Not m_crpt.CanWrite
                ' Only a read stream's final block is of no use here; a write error is passed on.
            Finally
                m_crpt = Nothing
            End Try
        End If
        m_base.Close(bPhysical)
    End Sub

	Public Function CanSave() As Boolean Implements IBaseStream.CanSave
		Return m_base.CanSave
	End Function

	Public Function CanWrite() As Boolean Implements IBaseStream.CanWrite
		Return m_base.CanWrite
	End Function
	''' <summary>
	''' forward the pos reset to the base class
	''' </summary>
	''' <remarks></remarks>
	Public Sub CutLength() Implements IBaseStream.CutLength
		m_base.CutLength()
    End Sub
    Public ReadOnly Property FileName() As String Implements IBaseStream.FileName
        Get
            Return m_base.FileName
        End Get
    End Property
    Public Sub ClearFileName() Implements IBaseStream.ClearFileName
        m_base.ClearFileName()
    End Sub
End Class

''' <summary>
''' class to use the filehandling an a memorystream
''' </summary>
''' <remarks></remarks>
Public Class MemoryFile
    Implements IBaseStream
    Private m_currentfile As Stream



    ''' <summary>
    ''' save the stream in an internal object
    ''' </summary>
    ''' <param name="stream"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal stream As Stream)
        m_currentfile = stream
    End Sub


    Public ReadOnly Property FileName() As String Implements IBaseStream.FileName
        Get
            Return "in memory"
        End Get
    End Property

    Public Sub ClearFileName() Implements IBaseStream.ClearFileName
    End Sub
    ''' <summary>
    ''' Can this file be saved the task is that other write access will be detected at save and not after that.
    ''' Saving Compressed files is always OK because otherwise we definetly forget saves
    ''' </summary>
    ''' <returns>true if we can save</returns>
    ''' <remarks> this is called by save.</remarks>
    Public Function CanSave() As Boolean Implements IBaseStream.CanSave
        Return True
    End Function
    ''' <summary>
    ''' Any of our stream does allow write as long as the stream is not closed of course and our file exists
    ''' </summary>
    ''' <returns>true if we can save</returns>
    ''' <remarks></remarks>
    Public Function CanWrite() As Boolean Implements IBaseStream.CanWrite
        Return m_currentfile IsNot Nothing
    End Function
    ''' <summary>
    ''' Open the stream
    ''' </summary>
    ''' <param name="ForWriting">If opening a file for reading and we do not have the necessary rights throw an exception</param>
    ''' <returns>the stream</returns>
    ''' <remarks></remarks>
    Public Function Open(ByVal ForWriting As Boolean) As System.IO.Stream Implements IBaseStream.Open
        If Not m_currentfile.CanWrite And ForWriting Then
            Throw New InvalidOperationException(Evdavik.GlobalRes.Localized.Strings("FileSaveFailed"))
        End If
        If m_currentfile IsNot Nothing Then m_currentfile.Seek(0, SeekOrigin.Begin)
        Return m_currentfile
    End Function

    Public Sub Close(ByVal bPhysical As Boolean) Implements IBaseStream.Close
        If m_currentfile IsNot Nothing Then
            m_currentfile.Flush()
            m_currentfile.Close()
        End If
        Return
    End Sub

    Public Sub CutLength() Implements IBaseStream.CutLength
        If m_currentfile IsNot Nothing AndAlso m_currentfile.CanWrite() AndAlso m_currentfile.CanSeek() AndAlso m_currentfile.Position < m_currentfile.Length Then
            m_currentfile.SetLength(m_currentfile.Position)
        End If

    End Sub

End Class
