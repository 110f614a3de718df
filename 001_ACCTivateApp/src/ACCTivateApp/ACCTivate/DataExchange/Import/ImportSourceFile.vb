' Holds the settings that describe one import source: path, format, delimiter, text qualifier,
' fixed record length, line-feed flag, header-row flag and table name, exposed through
' IImportSourceFile. Callers can set each property directly, or call SetFilenameAndAutoDetect to
' fill in the format settings from the file extension. No property setter validates or
' cross-checks its value.
Option Explicit On

Imports ACCTivateApp.ACCTivateAppInterfaces

Namespace ACCTivateApp.ACCTivate.DataExchange.Import
Public Class ImportSourceFile
    Implements IImportSourceFile

    Private m_FileType As String
    Private m_FilePath As String
    Private m_RecordLength As Integer
    Private m_LineFeed As Boolean
    Private m_Delimiter As String
    Private m_TextQualifier As String
    Private m_FirstRowFieldNames As Boolean

    ''' <summary>
    ''' Table name paired with the source file. SetFilenameAndAutoDetect trims it, except in the
    ''' Access branch.
    ''' </summary>
    Private m_Table As String


    Public Property FileType As String Implements IImportSourceFile.FileType
        Get
            Return m_FileType
        End Get
        Set(ByVal Value As String)
            m_FileType = Value
        End Set
    End Property

    Public Property FilePath As String Implements IImportSourceFile.FilePath
        Get
            Return m_FilePath
        End Get
        Set(ByVal Value As String)
            m_FilePath = Value
        End Set
    End Property

    Public Property RecordLength As Integer Implements IImportSourceFile.RecordLength
        Get
            Return m_RecordLength
        End Get
        Set(ByVal Value As Integer)
            m_RecordLength = Value
        End Set
    End Property

    Public Property LineFeed As Boolean Implements IImportSourceFile.LineFeed
        Get
            Return m_LineFeed
        End Get
        Set(ByVal Value As Boolean)
            m_LineFeed = Value
        End Set
    End Property

    Public Property Delimiter As String Implements IImportSourceFile.Delimiter
        Get
            Return m_Delimiter
        End Get
        Set(ByVal Value As String)
            m_Delimiter = Value
        End Set
    End Property

    Public Property TextQualifier As String Implements IImportSourceFile.TextQualifier
        Get
            Return m_TextQualifier
        End Get
        Set(ByVal Value As String)
            m_TextQualifier = Value
        End Set
    End Property

    Public Property FirstRowFieldNames As Boolean Implements IImportSourceFile.FirstRowFieldNames
        Get
            Return m_FirstRowFieldNames
        End Get
        Set(ByVal Value As Boolean)
            m_FirstRowFieldNames = Value
        End Set
    End Property

    Public Property Table As String Implements IImportSourceFile.Table
        Get
            Return m_Table
        End Get
        Set(ByVal Value As String)
            m_Table = Value
        End Set
    End Property

    ''' <summary>
    ''' Always trims the filename and table, clears LineFeed and sets RecordLength to 0, then picks
    ''' the format settings from the extension. An extension matching no branch leaves FileType,
    ''' Delimiter and TextQualifier as they were before the call.
    ''' </summary>
    Public Sub SetFilenameAndAutoDetect(ByVal Filename As String, ByVal TableName As String) Implements IImportSourceFile.SetFilenameAndAutoDetect
        m_FilePath = Trim(Filename)
        m_Table = Trim(TableName)
        m_LineFeed = False
        m_RecordLength = 0
        ' A blank or all-space filename trims to "", so every format setting is cleared.
        If m_FilePath = "" Then
            m_FileType = ""
            m_Delimiter = ""
            m_TextQualifier = ""
        Else
            ' Matching ignores case, so "Data.XLSX" gives ".xlsx" from the last five characters
            ' and is treated as Excel.
            If LCase(Right(m_FilePath, 4)) = ".xls" Or LCase(Right(m_FilePath, 5)) = ".xlsx" Then
                m_FileType = "Excel"
                m_Delimiter = ""
                m_TextQualifier = ""
            ElseIf LCase(Right(m_FilePath, 4)) = ".csv" Then
                m_FileType = "Text"
                m_Delimiter = ","
                ' The qualifier is a single double-quote character.
                m_TextQualifier = """"
            ElseIf LCase(Right(m_FilePath, 4)) = ".txt" Then
                m_FileType = "Text"
                ' .txt files are read as tab-delimited, with no qualifier.
                m_Delimiter = vbTab
                m_TextQualifier = ""
            ElseIf LCase(Right(m_FilePath, 4)) = ".mdb" Then
                m_FileType = "Access"
                m_Delimiter = ""
                m_TextQualifier = ""
                ' Stores the untrimmed argument, overriding the trimmed value set above.
                m_Table = TableName
                ' The fields are already assigned before this throw, so the object keeps FileType
                ' "Access" and the new path after the exception.
                Throw New ACCTivateException("Access databases aren't supported")
            End If
        End If
    End Sub

End Class
End Namespace
