Imports System.IO

Public Module basFile

    'ファイル情報
    Public Structure pinfFile
        Public Size As Long
        Public DateWrite As Date
    End Structure

    'パスとファイル名を結合する
    Public Function pAdd_PathFileNet(ByVal strPath As String, ByVal strFile As String) As String
        Return Path.Combine(strPath, strFile)
    End Function

    Public Function pAdd_PathFile(ByVal strPath As String, ByVal strFile As String) As String
        Return pAdd_PathFileNet(strPath, strFile)
    End Function

    '実行ファイルのフォルダ
    Public Function pGetPath2Exe() As String
        Return AppDomain.CurrentDomain.BaseDirectory.TrimEnd(Path.DirectorySeparatorChar)
    End Function

    Public Function pGetPath2Temp() As String
        Return Path.GetTempPath().TrimEnd(Path.DirectorySeparatorChar)
    End Function

    ''' <summary>
    ''' Folder for the window and control settings of the program started from this folder.
    ''' </summary>
    Public Function pGetPath2NasubyAppSettingExeRoute() As String
        Dim strPath As String = pAdd_PathFileNet(pGetPath2Exe(), "Setting")
        pCreateFolder(strPath)
        Return strPath
    End Function

    '実行ファイル名(拡張子なし)
    Public Function pGetApp2RouteExecuteName() As String
        Return basComm.pGetAppExeName()
    End Function

    Public Function pCreateFolder(ByVal strPath As String) As basComm.eRetCode
        Try
            Directory.CreateDirectory(strPath)
            Return basComm.eRetCode.ok
        Catch ex As Exception
            Return basComm.eRetCode.failed
        End Try
    End Function

    Public Function pChk_File(ByVal strFile As String) As basComm.eRetCode
        If File.Exists(strFile) Then Return basComm.eRetCode.ok
        Return basComm.eRetCode.failed
    End Function

    Public Function pChk_Folder(ByVal strPath As String) As basComm.eRetCode
        If Directory.Exists(strPath) Then Return basComm.eRetCode.ok
        Return basComm.eRetCode.failed
    End Function

    Public Function pFileCopy(ByVal strFrom As String, ByVal strTo As String, ByVal bolOverwrite As Boolean) As basComm.eRetCode
        Try
            File.Copy(strFrom, strTo, bolOverwrite)
            Return basComm.eRetCode.ok
        Catch ex As Exception
            Return basComm.eRetCode.failed
        End Try
    End Function

    Public Function pFileMove(ByVal strFrom As String, ByVal strTo As String) As basComm.eRetCode
        Try
            File.Move(strFrom, strTo)
            Return basComm.eRetCode.ok
        Catch ex As Exception
            Return basComm.eRetCode.failed
        End Try
    End Function

    ''' <summary>
    ''' Deletes strFile, or with a pattern such as "*.tmp" the files in folder strFile that match it.
    ''' A missing file is no error.
    ''' </summary>
    Public Function pFileDelete(ByVal strFile As String, ByVal strPattern As String) As basComm.eRetCode
        Try
            If strPattern.Length = 0 Then
                If File.Exists(strFile) Then File.Delete(strFile)
            Else
                For Each strName As String In Directory.GetFiles(strFile, strPattern)
                    File.Delete(strName)
                Next
            End If
            Return basComm.eRetCode.ok
        Catch ex As Exception
            Return basComm.eRetCode.failed
        End Try
    End Function

    ' Without bolOverwrite an existing strTo makes the move, and so the rename, fail.
    Public Function pFileRename(ByVal strFrom As String, ByVal strTo As String, ByVal bolOverwrite As Boolean) As basComm.eRetCode
        If bolOverwrite Then pFileDelete(strTo, "")
        Return pFileMove(strFrom, strTo)
    End Function

    'フォルダを中身ごと削除する
    Public Function pFolderDelete(ByVal strPath As String) As basComm.eRetCode
        Try
            Directory.Delete(strPath, True)
            Return basComm.eRetCode.ok
        Catch ex As Exception
            Return basComm.eRetCode.failed
        End Try
    End Function

    ''' <summary>
    ''' Size and last write time of a file (in UTC when bolUtc, left at Date.MinValue unless
    ''' bolDateWrite); a missing file gives size 0.
    ''' </summary>
    Public Function pGetFileInfo(ByVal strFile As String, ByVal bolUtc As Boolean, ByVal bolDateWrite As Boolean) As pinfFile
        Dim infFile As New pinfFile
        infFile.DateWrite = Date.MinValue
        If Not File.Exists(strFile) Then Return infFile
        Dim objInfo As New FileInfo(strFile)
        infFile.Size = objInfo.Length
        If bolDateWrite Then
            infFile.DateWrite = If(bolUtc, objInfo.LastWriteTimeUtc, objInfo.LastWriteTime)
        End If
        Return infFile
    End Function

    'フルパスからファイル名
    Public Function pGetFilePathName2FileNameNet(ByVal strPathFile As String) As String
        Return Path.GetFileName(strPathFile)
    End Function

    'フルパスから最後のフォルダ名
    Public Function pGetFilePathName2LastPathNameNet(ByVal strPath As String) As String
        Return Path.GetFileName(strPath.TrimEnd(Path.DirectorySeparatorChar))
    End Function

    ''' <summary>
    ''' ok when a ready drive's name starts with strDrive: "C" for "C:\", "/" for "/" here.
    ''' </summary>
    Public Function pDriveExists(ByVal strDrive As String) As basComm.eRetCode
        For Each objDrive As DriveInfo In DriveInfo.GetDrives()
            If objDrive.Name.StartsWith(strDrive, StringComparison.OrdinalIgnoreCase) AndAlso objDrive.IsReady Then
                Return basComm.eRetCode.ok
            End If
        Next
        Return basComm.eRetCode.failed
    End Function

End Module
