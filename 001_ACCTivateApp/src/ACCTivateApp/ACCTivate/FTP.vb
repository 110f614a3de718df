Imports System.Collections.Generic
Imports System.Net.Sockets
Imports System.IO
Imports System.Net

Namespace ACCTivateApp.ACCTivate

Public Class FTP

#Region "Delcarations & Events"
	''' <summary>
	''' One parsed line of a directory listing; fields not filled by the parser keep their default
	''' values.
	''' </summary>
	Private Structure DirEntry
		Dim Flags As String					 ' whatever permissions/flags a file has in FTPFileSystem
		Dim IsFile As Boolean					' indicates whether entry represents file or subdirectory
		Dim Owner As String					 ' owner of a file/directory or an empty string
		Dim Group As String					 ' group of a file/directory or an empty string
		Dim FileSize As Long					' size of a file or a -1 for any directory
		Dim Created As Date					 ' date and time at which file or directory has been created
		Dim FileName As String				  ' name of the file or directory, EXCLUDING any path
	End Structure

	' this is the user account and password to access the FTP server
	Private _FtpCredentials As NetworkCredential
#End Region

#Region "ctor"
	Public Sub New(FTPUser As String, FTPPass As String)
		' The same credentials are attached to every request this instance makes.
		_FtpCredentials = New NetworkCredential(FTPUser, FTPPass)
	End Sub
#End Region

#Region "File & Folder Management"
	''' <summary>Uploads a file from the local file system to a designated path on a remote server. (Note: both paths should be complete.)</summary>
	''' <param name="FileName">The name of the file to upload.</param>
	''' <param name="FilePath">The full path to the folder containing the file to be uploaded, on the local machine.</param>
	''' <param name="FTPPath">The full path to the destination folder on the FTP server.</param>
	''' <returns>List(Of String); the 1st item of the list will contain an error message if any occured, 0 items if no messages returned.</returns>
	Public Function UploadFile(FileName As String, FilePath As String, FTPPath As String) As List(Of String)
		Return UploadFile({FileName}, FilePath, FTPPath)
	End Function
	''' <summary>Uploads file(s) from the local file system to a designated path on a remote server. (Note: both paths should be complete.)</summary>
	''' <param name="FileNames">One or more filenames (in a string array) of the files to upload.</param>
	''' <param name="FilePath">The full path to the folder containing the files to be uploaded, on the local machine.</param>
	''' <param name="FTPPath">The full path to the destination folder on the FTP server.</param>
	Public Function UploadFile(FileNames As String(), FilePath As String, FTPPath As String) As List(Of String)
		Dim Result As New List(Of String)
		' declare this outside of the Using block so it's available to the error handler if needed.
		Dim FileReq As FtpWebRequest = Nothing
		' require directory to exist
		If DirectoryExists(FTPPath).IsFalse Then
			Result.Add("Could not find directory {0} on server.".FormatWith(FTPPath.QuotedText))
			Return Result
		End If

		Try
			Dim ItemIndex As Integer = 0
			For Each FileName In FileNames
				' Raised before each file with a zero-based index, so 3 files report (0,3), (1,3),
				' (2,3) and never (3,3).
				RaiseEvent Progress(ItemIndex, FileNames.Count)
				ItemIndex += 1
				Dim File As New FileInfo(IO.Path.Combine(FilePath, FileName))
				Using FileStm As FileStream = File.OpenRead()
					Dim FName As String = FTPFilePath(FileName, FTPPath)

					FileReq = DirectCast(WebRequest.Create(FName), FtpWebRequest)
					With FileReq
						.Method = WebRequestMethods.Ftp.UploadFile
						.Credentials = _FtpCredentials
						' Each upload request closes its control connection when done instead of
						' reusing it.
						.KeepAlive = False
						' I ran into an issue with large files timing out without doing this
						.Timeout = 20000
						' The server is told the exact byte count taken from the local file.
						.ContentLength = File.Length
					End With

					Using Stream As Stream = FileReq.GetRequestStream()
						' Despite its name, FileLength is the buffer size. Data is copied in
						' 2048-byte chunks until Read returns 0.
						Dim FileLength As Integer = 2048
						Dim Buffer As Byte() = New Byte(FileLength - 1) {}
						Dim BytesRead As Integer = FileStm.Read(Buffer, 0, FileLength)
						Do Until BytesRead = 0
							Stream.Write(Buffer, 0, BytesRead)
							BytesRead = FileStm.Read(Buffer, 0, FileLength)
						Loop
						Stream.Close()
						Stream.Dispose()

						' The response is requested only after the request stream is closed, which
						' ends the upload. ClosingData (226) means the transfer completed.
						Dim FileResp As FtpWebResponse = DirectCast(FileReq.GetResponse, FtpWebResponse)
						If FileResp.StatusCode = FtpStatusCode.ClosingData Then
							Result.Add("{0} successfully uploaded.".FormatWith(FileName.QuotedText))
						Else
							Result.Add("Unexpected result while uploading {0}, {1}".FormatWith(FileName.QuotedText, FileResp.StatusDescription.TrimCrLf))
						End If
					End Using
					FileStm.Close()
				End Using
			Next
		Catch ex As Exception
			' An exception stops the remaining files. The error goes only to the Message event,
			' while Result keeps the messages for files already done.
			HandleError(ex, FileReq)
		End Try
		Return Result
	End Function

	''' <summary>Downloads a file from the FTP server to a designated path on the local machine.</summary>
	''' <param name="FileName">The name of the file to download.</param>
	''' <param name="FilePath">The full path to the folder containing the file to be downloaded, on the local machine.</param>
	''' <param name="FTPPath">The full path to the folder containing the files to be downloaded.</param>
	''' <returns>List(Of String); the 1st item of the list will contain an error message if any occured, 0 items if no messages returned.</returns>
	Public Function DownloadFile(FileName As String, FilePath As String, FTPPath As String) As List(Of String)
		Return DownloadFile({FileName}, FilePath, FTPPath)
	End Function

	''' <summary>Download file(s) from the FTP server to a designated path on the local machine.</summary>
	''' <param name="FileNames">One or more filenames (as a string array) of the files to download.</param>
	''' <param name="FilePath">The full path to the folder containing the files to be downloaded, on the local machine.</param>
	''' <param name="FTPPath">The full path to the folder containing the files to be downloaded.</param>
	Public Function DownloadFile(FileNames As String(), FilePath As String, FTPPath As String) As List(Of String)
		Dim Result As New List(Of String)
		' declare this outside of the Using block so it's available to the error handler if needed.
		Dim FileReq As FtpWebRequest = Nothing
		' require directory to exist
		If DirectoryExists(FTPPath).IsFalse Then
			Result.Add("Could not find directory {0} on server.".FormatWith(FTPPath.QuotedText))
			Return Result
		End If

		Try
			For Each FileName In FileNames
				' Names that would land outside the local folder are reported and skipped, and no
				' request is made for them.
				Dim LocalFileName As String = LocalFilePath(FileName, FilePath)
				If LocalFileName Is Nothing Then
					Result.Add("Skipping {0}, the name does not resolve to a file within the local folder.".FormatWith(FileName.QuotedText))
					Continue For
				End If
				Dim FName As String = FTPFilePath(FileName, FTPPath)

				FileReq = DirectCast(WebRequest.Create(FName), FtpWebRequest)
				With FileReq
					.KeepAlive = False
					.Method = WebRequestMethods.Ftp.DownloadFile
					.Credentials = _FtpCredentials
				End With
				' FileMode.Create truncates or creates the local file before the server answers,
				' so a failed download leaves an empty or partial file behind.
				Using LocalFileStm As New FileStream(LocalFileName, FileMode.Create)
					Using FileResp As FtpWebResponse = DirectCast(FileReq.GetResponse, FtpWebResponse)
						Using Stream As Stream = FileResp.GetResponseStream
							Stream.CopyTo(LocalFileStm)
							Stream.Close()
						End Using
						If File.Exists(LocalFileName) Then
							If FileResp.StatusCode = FtpStatusCode.ClosingData Then
								Result.Add("{0} successfully downloaded.".FormatWith(FileName.QuotedText))
							Else
								Result.Add("Unexpected result while downloading {0}, {1}".FormatWith(FileName.QuotedText, FileResp.StatusDescription.TrimCrLf))
							End If
						Else
							Result.Add("{0} successfully downloaded.".FormatWith(FileName))
						End If
						FileResp.Close()
					End Using
					LocalFileStm.Close()
				End Using
			Next
		Catch ex As Exception
			HandleError(ex, FileReq)
		End Try
		Return Result
	End Function

	''' <summary>Deletes a file from the FTP server.</summary>
	''' <param name="FileName">The name of the file to delete.</param>
	''' <param name="FTPPath">The full path to the folder containing the file to be deleted.</param>
	Public Function DeleteFile(FileName As String, FTPPath As String) As List(Of String)
		Return DeleteFile({FileName}, FTPPath)
	End Function

	''' <summary>Deletes file(s) from the FTP server.</summary>
	''' <param name="FileNames">One or more filenames (in a string array) of the files to delete.</param>
	''' <param name="FTPPath">The full path to the folder containing the file to be deleted.</param>
	Public Function DeleteFile(FileNames As String(), FTPPath As String) As List(Of String)
		Dim Result As New List(Of String)
		' declare this outside of the Using block so it's available to the error handler if needed.
		Dim FileReq As FtpWebRequest = Nothing
		' require directory to exist
		If DirectoryExists(FTPPath).IsFalse Then
			Result.Add("Could not find directory {0} on server.".FormatWith(FTPPath.QuotedText))
			Return Result
		End If
		Try

			For Each FileName In FileNames
				' require file to exist on server
				If FileExists(FileName, FTPPath).IsFalse Then
					' Checking existence costs one SIZE request per file before the delete.
					Result.Add("{0} not found on server.".FormatWith(FileName.QuotedText))
					Continue For ' it was not found on server
				End If
				Dim FName As String = FTPFilePath(FileName, FTPPath)

				FileReq = DirectCast(WebRequest.Create(FName), FtpWebRequest)
				Dim FileResp As FtpWebResponse

				With FileReq
					.KeepAlive = False
					.Method = WebRequestMethods.Ftp.DeleteFile
					.Credentials = _FtpCredentials
					.UseBinary = True
					.UsePassive = True
					.KeepAlive = True
				End With
				FileResp = DirectCast(FileReq.GetResponse, FtpWebResponse)
				' FileActionOK (250) is the reply expected for a completed delete.
				If FileResp.StatusCode = FtpStatusCode.FileActionOK Then
					Result.Add("{0} successfully deleted from server.".FormatWith(FileName.QuotedText))
				Else
					Result.Add("Unexpected result while deleting {0}, {1}".FormatWith(FileName.QuotedText, FileResp.StatusDescription.TrimCrLf))
				End If
			Next
		Catch ex As Exception
			HandleError(ex, FileReq)
		End Try
		Return Result
	End Function

	''' <summary>Retrieves the files present in FtpPath (and optionally downloads them based on a file mask)</summary>
	''' <param name="FilePath">The full local path being targeted for placing files being downloaded.</param>
	''' <param name="FtpPath">The full path to the folder on the FTP server to retrieve files from.</param>
	''' <param name="WithMask">Optional, defaults to "". A simple-minded filemask, only allows the use of * and ? characters, generally used to specify *.* or *.lst or similar. In the case of matching a filename, at least one match will result in success ignoring any files that do not match.</param>
	''' <param name="AndDownload">Optional, defaults to False. If True, indicates that files should be downloaded.</param>
	Public Function RetrieveFiles(FilePath As String, FtpPath As String, Optional WithMask As String = "", Optional AndDownload As Boolean = False) As List(Of String)
		Dim Result As New List(Of String)
		Try
			Dim FilesPresent As List(Of DirEntry) = GetDirectoryEntries(FtpPath)
			Dim I As Integer = 0
			For Each DirEntry In FilesPresent
				RaiseEvent Progress(I, FilesPresent.Count)
				I += 1
				If DirEntry.FileName.FitsMask(WithMask) Then
					If AndDownload Then
						Dim LocalFileName As String = LocalFilePath(DirEntry.FileName, FilePath)
						If LocalFileName Is Nothing Then
							Result.Add("Skipping {0}, the name does not resolve to a file within the local folder.".FormatWith(DirEntry.FileName.QuotedText))
							Continue For
						End If
						' Messages from DownloadFile are dropped; success is judged only by the
						' size check below. DownloadFile checks the folder again for every file.
						DownloadFile(DirEntry.FileName, FilePath, FtpPath)
						' Verify file size, then delete from FTP
						Dim LocalFileSize As Long = New IO.FileInfo(LocalFileName).Length
						' The server copy is deleted only when the local length equals the listed
						' size, so a failed download, which leaves an empty file, keeps it unless the
						' listed size is 0.
						If LocalFileSize = DirEntry.FileSize Then
							' Delete it
							Dim Msgs As List(Of String) = DeleteFile(DirEntry.FileName, FtpPath)
							' Only the first message from DeleteFile is inspected. A refused delete gives
							' none (its error goes to the Message event), and the next file follows.
							If Msgs.Count > 0 AndAlso Msgs(0).ContainsThis("success", True) Then
								Result.Add(DirEntry.FileName.QuotedText.ConcatThis(" successfully downloaded."))
							Else
								Result.AddRange(Msgs)
							End If
						Else
							' Do we really want to delete it from the FTP server if local copy is wrong size?  Can't see Why.
							AndDownload = AndDownload
						End If
					Else
						Result.Add("Found matching file {0}.".FormatWith(DirEntry.FileName.QuotedText))
					End If
				Else
					' Non-matching files are listed in the result but never downloaded or deleted.
					Result.Add("Skipping {0}, did not match file mask ({1}).".FormatWith(DirEntry.FileName.QuotedText, WithMask))
					' This file does not match the mask
					Continue For
				End If
			Next
		Catch ex As Exception
			' Errors reach the caller only through the Message event; the returned list holds the
			' files handled before the failure.
			RaiseEvent Message("Error:{0}".FormatWith(ex.Message))
		End Try
		Return Result
	End Function

	''' <summary>Checks to see if the designated directory exists.</summary>
	''' <param name="Path">The full path to the directory being checked for existence.</param>
	Public Function DirectoryExists(Path As String) As Boolean
		Dim Result As Boolean = False
		Dim FlagReq As FtpWebRequest = Nothing
		Try
			FlagReq = DirectCast(WebRequest.Create(Path), FtpWebRequest)
			With FlagReq
				.Credentials = _FtpCredentials
				.Method = WebRequestMethods.Ftp.PrintWorkingDirectory
				Dim Resp As FtpWebResponse = DirectCast(.GetResponse, FtpWebResponse)
			End With
			' Reached only if the PWD request succeeded. A WebException leaves False and also
			' raises a Message event; other exception types propagate to the caller.
			Result = True
		Catch ex As WebException
			HandleError(ex, FlagReq)
		End Try
		Return Result
	End Function
	''' <summary> Creates a full pathname from the server FTPPath and FileName. </summary>
	''' <param name="FileName">File Name that will be combined with the FTPPath to form a complete path. </param>
	''' <param name="FTPPath">The path on the FTP server the file is expected to be located in. </param>
	''' <returns>String; the full path to an FTP file. </returns>
	Private Function FTPFilePath(FileName As String, FTPPath As String) As String
		Return FTPPath.ConcatThis("/").ConcatThis(FileName)
	End Function
	''' <summary> Combines a local folder and a file name, returning Nothing if the result lies outside that folder. </summary>
	Private Function LocalFilePath(FileName As String, FilePath As String) As String
		' An empty or missing local folder resolves against the process's current directory.
		Dim BaseFolder As String = IO.Path.GetFullPath(If(String.IsNullOrEmpty(FilePath), ".", FilePath))
		Dim FullName As String = IO.Path.GetFullPath(IO.Path.Combine(BaseFolder, FileName))
		' The separator is appended after FullName is built, so only the prefix test sees it;
		' without it "C:\In" would accept "C:\Inbox\a.txt".
		If Not BaseFolder.EndsWith(IO.Path.DirectorySeparatorChar.ToString()) Then
			BaseFolder &= IO.Path.DirectorySeparatorChar
		End If
		' The request must start with the folder plus a separator, so "C:\In\..\x.txt" (resolving
		' to "C:\x.txt") and "C:\InOther\x.txt" are rejected, and the folder itself is rejected by
		' the length test.
		If FullName.StartsWith(BaseFolder, StringComparison.OrdinalIgnoreCase) AndAlso FullName.Length > BaseFolder.Length Then
			Return FullName
		End If
		Return Nothing
	End Function
	''' <summary>Checks to see if the designated file exists within the designated path.</summary>
	''' <param name="FileName">The name of the file being checked for existence. Does not need to include the path.</param>
	''' <param name="FTPPath">The full path to the folder where the file resides.</param>
	Public Function FileExists(FileName As String, FTPPath As String) As Boolean
		' FileSize returns -1 only on a WebException, so any size of 0 or more, including an empty
		' file, counts as existing.
		Return (FileSize(FileName, FTPPath) < 0).IsFalse
	End Function
	''' <summary>Returns the timestamp of a file, if the file exists.</summary>
	''' <param name="FileName">The name of the file to check. Does not need to include the path.</param>
	''' <param name="FTPPath">The full path to the folder where the file resides.</param>
	Public Function FileDateTime(FileName As String, FTPPath As String) As DateTime
		Dim Result As DateTime = Date.MinValue
		Dim FlagReq As FtpWebRequest = Nothing
		Try
			FlagReq = DirectCast(WebRequest.Create(FTPFilePath(FileName, FTPPath)), FtpWebRequest)
			With FlagReq
				.Credentials = _FtpCredentials
				.Method = WebRequestMethods.Ftp.GetDateTimestamp
				Dim Resp As FtpWebResponse = DirectCast(.GetResponse, FtpWebResponse)
				Result = Resp.LastModified
			End With
		Catch ex As WebException
			' Date.MinValue signals that the timestamp could not be read.
			Return Result
		End Try
		Return Result
	End Function
	''' <summary>Returns the size of a file in bytes, if the file is present in FTPPath.</summary>
	''' <param name="FileName">The name of the file to check. Does not need to include the path.</param>
	''' <param name="FTPPath">The full path to the folder where the file resides.</param>
	Public Function FileSize(FileName As String, FTPPath As String) As Long
		Dim FlagReq As FtpWebRequest = Nothing
		Try
			FlagReq = DirectCast(WebRequest.Create(FTPFilePath(FileName, FTPPath)), FtpWebRequest)
			With FlagReq
				.Credentials = _FtpCredentials
				.Method = WebRequestMethods.Ftp.GetFileSize
				Dim Resp As FtpWebResponse = DirectCast(.GetResponse, FtpWebResponse)
				Return Resp.ContentLength
			End With
		Catch ex As WebException
			' -1 is the not-found value that FileExists relies on.
			Return -1 ' cannot be found
		End Try
	End Function

#End Region

#Region "Helper Functions"

	Private Function GetDirectoryEntries(FtpPath As String) As List(Of DirEntry)
		Dim Result As New List(Of DirEntry)
		Try
			' An empty simple listing means nothing to match, so the detailed listing is never
			' requested. GetStringResponse also returns "" on error, so an unreadable folder looks
			' empty here.
			Dim SimpleDirectory As String = ListDirectory(FtpPath, True).TrimCrLf
			If SimpleDirectory.Length = 0 Then
				Return Result
			End If
			Dim DetailedDirectory As String = ListDirectory(FtpPath, False).TrimCrLf
			Dim SimpleEntries As String() = Split(SimpleDirectory, vbCrLf)
			Dim DetailEntries As String() = Split(DetailedDirectory.Trim, vbCrLf)

			For Each Item As String In DetailEntries
				' Skips "." and ".." and the "total N" header some servers put at the top of
				' detailed listings.
				If Item.EndsWithThis(" .", True) OrElse Item.EndsWithThis(" ..", True) OrElse Item.StartsWith("total") Then
					Continue For
				End If
				' When the first 10 characters parse as a date, the line is treated as a
				' date-first listing. Such entries get only FileName and FileSize (a "<DIR>"
				' leaves 0): IsFile stays False, and directories are not filtered out.
				Dim PotentialDateTime As String = Item.VBLeft(10)
				Dim IsTimeStamp As Boolean = Date.TryParse(PotentialDateTime, New Date)

				For Each FileName In SimpleEntries
					' Detail lines are matched to simple names by the name that ends them after a
					' space, so an entry's name always comes from the simple list and never from
					' the detail text, and "1.txt" does not take the line of "PO1.txt".
					If Item.EndsWithThis(" " & FileName, True) Then
						If IsTimeStamp Then
							Dim DirEntry As New DirEntry
							DirEntry.FileName = FileName
							' The size is the last field before the name.
							Long.TryParse(Item.VBLeft(Item.Length - FileName.Length).Trim.SplitAt(" ", True).RightHalf, DirEntry.FileSize)
							Result.Add(DirEntry)
						Else
							Dim DirEntry As DirEntry = ParseUnixEntry(Item, FileName)
							If DirEntry.IsFile Then
								Result.Add(DirEntry)
							End If
						End If
					End If
				Next

			Next
		Catch ex As Exception
			Throw
		End Try

		Return Result
	End Function

	Private Function ParseUnixEntry(Detail As String, Simple As String) As DirEntry
		Dim Result As New DirEntry
		Result.FileName = Simple

		' Parse details
		'
		' Unix directory of all files:
		' drw------- 1 Owner Group           0 Jun 16 14:58 Temp
		' -rw------- 1 Owner Group     9148126 Feb 10 14:16 authorize.net.log.txt
		'
		' The file's permissions is listed first ex: "-rw-rw-rw". The first char represents the file type ("d" for directory and "-" for file). The following three characters represent the permissions for the user, group, and others.
		' Next, an integer (1 in the above example) represents either the number of sub-directories or the link count.
		' Next the owner and group names are listed ("user" and "group" respectively).
		' Next the size of the file (in bytes) is listed (1024).
		' Next the modified date and time are listed ("Feb 6 1997").
		' Last the name of the file is listed ("ftpshel.pl")

		' parse the detailed info:
		Detail = Detail.ReplaceThis(Simple, "").Trim
		' file flags (e.g. "-rw-rw-rw"):
		With Detail.SplitAt(" ")
			Result.Flags = .LeftHalf.Trim
			Detail = .RightHalf.Trim
		End With
		' determine if the specified entry is a sub-directory or a -file:
		Result.IsFile = Result.Flags.StartsWithThis("d", True).IsFalse
		' Directories return with only Flags and FileName set; GetDirectoryEntries discards them.
		If Result.IsFile.IsFalse Then
			Return Result
		End If
		' piece 2 skipped - a file represents a single entry, the directory represents a number of entries here; its not used anyway
		Detail = Detail.SplitAt(" ").RightHalf.Trim

		' remove the third part, the owner of a file:
		With Detail.SplitAt(" ")
			Result.Owner = .LeftHalf.Trim
			Detail = .RightHalf.Trim
		End With

		' remove the forth part, the -group of a file:
		With Detail.SplitAt(" ")
			Result.Group = .LeftHalf.Trim
			Detail = .RightHalf.Trim
		End With

		With Detail.SplitAt(" ")
			' A size field that is not numeric throws here. The exception passes through
			' GetDirectoryEntries and ends RetrieveFiles with whatever Result it has so far.
			Result.FileSize = Long.Parse(.LeftHalf.Trim)
			Result.Created = Date.MinValue
			Try
				Dim PaddedDate As String = .RightHalf.Trim
				' Unix listings show a time instead of a year for recent files, so "Feb 10 14:16"
				' is parsed with the current year prepended. If parsing fails, Created stays
				' Date.MinValue.
				If PaddedDate.ContainsThis(":", True) Then
					PaddedDate = "{0} {1}".FormatWith(Today.Year, PaddedDate)
				End If
				Result.Created = DateTime.Parse(PaddedDate)
			Catch ex As Exception
				' ignore
			End Try
		End With
		Return Result
	End Function

	''' <summary>List entries (both directories and files) within a given FTP folder. Entries are not separated into files or folders.</summary>
	''' <param name="FTPPath">The full path to the folder to list entries within.</param>
	''' <param name="SimpleList">Optional; boolean defining if the list returned should be a simple list of names rather than detailed. Defaults to false.</param>
	Private Function ListDirectory(FTPPath As String, Optional SimpleList As Boolean = False) As String
		Dim Result As String = ""
		Dim FtpReq As FtpWebRequest = Nothing
		Try
			FtpReq = DirectCast(WebRequest.Create(FTPPath), FtpWebRequest)
			FtpReq.Credentials = _FtpCredentials
			If SimpleList Then
				FtpReq.Method = WebRequestMethods.Ftp.ListDirectory
			Else
				FtpReq.Method = WebRequestMethods.Ftp.ListDirectoryDetails
			End If

			Result = GetStringResponse(FtpReq)
			FtpReq.Abort()
		Catch ex As Exception
			HandleError(ex, FtpReq)
		End Try
		Return Result
	End Function

	Private Function GetStringResponse(FtpReq As FtpWebRequest) As String
		Dim Result As String = ""

		Try
			Using FtpResp As FtpWebResponse = DirectCast(FtpReq.GetResponse(), FtpWebResponse)
				Using FtpStream As Stream = FtpResp.GetResponseStream()
					Using Reader As New StreamReader(FtpStream)
						Result = Reader.ReadToEnd
						Reader.Close()
					End Using
					FtpStream.Close()
				End Using
				FtpResp.Close()
			End Using
		Catch ex As Exception
			' Failures are reported through the Message event and yield an empty string instead of
			' an exception.
			HandleError(ex, FtpReq)
		End Try
		Return Result
	End Function

	Public Delegate Sub MessageEventHandler(Message As String)
	Public Event Message As MessageEventHandler
	Public Delegate Sub ProgressEventHandler(Index As Integer, Total As Integer)
	Public Event Progress As ProgressEventHandler

	''' <summary>
	''' Classifies errors by message text: 530 is the FTP reply for a failed login and 550 for an
	''' unavailable file or path. Every case ends in a Message event.
	''' </summary>
	Private Sub HandleError(ByVal ex As Exception, FtpReq As FtpWebRequest)
		Dim Msg As String = ex.Message
		Select Case True
			Case Msg.ContainsThis("could not be resolved", True)
				Msg = "Error:{0}".FormatWith(Msg)
			Case Msg.ContainsThis("error: (530)", True)
				Dim Server As String = "<unknown>"
				If FtpReq IsNot Nothing OrElse FtpReq.RequestUri IsNot Nothing Then
					Server = FtpReq.RequestUri.Host
				End If
				Msg = "{0}  Check that your UserId and Password are set up correctly.  Host: {1}.".FormatWith(ex.Message, Server)

			Case Msg.ContainsThis("error: (550)", True)
				Dim Location As String = "<unknown>"
				If FtpReq IsNot Nothing OrElse FtpReq.RequestUri IsNot Nothing Then
					Location = FtpReq.RequestUri.AbsolutePath
				End If
				Msg = "{0}  Check that the server path was set up correctly.  Path: {1}.".FormatWith(ex.Message, Location)

			Case Else
				Msg = "Error:{0}".FormatWith(Msg)
		End Select
		RaiseEvent Message(Msg)
	End Sub
#End Region

End Class
End Namespace
