' Scans an NCR-format mailbox folder and passes each file whose first characters look like an X12
' 945 interchange to ProcessFile, raising the found event first. ProcessMailBox relies on the base
' class call to succeed before any file is read. It walks the folder through the shared Dir
' enumeration.
Imports System.IO

Namespace ACCTivateApp.ACCTivate.EDI
    Public Class WHShipAdvice_NCR
        Inherits WHShipAdvice
        '  Parse the Next file to look for NCR X12 945 format
        Public Sub New(User As User, EDIShared As EDIShared)
            MyBase.New(User, EDIShared)
        End Sub
        Public Overrides Function ProcessMailBox(Totals As Summary) As Boolean
            If Not MyBase.ProcessMailBox(Totals) Then Return False

            ' Mailboxes of any other format return False without any file being read.
            If Totals.Box.FileFormat <> "NCR" Then Return False

            With m_Totals.Box
                m_Totals.FileName = Dir(.FullPath(False), FileAttribute.Normal)
                While m_Totals.FileName.IsNotEmpty
                    Dim FN As String = Path.Combine(.MailBoxPath, m_Totals.FileName)
                    If IsNCRX12945File(FN) Then
                        RaiseFoundEvent()
                        ProcessFile(FN)
                    End If
                    ' Dir() with no argument continues the listing started above, so nothing
                    ' between the two calls may start a new Dir search.
                    m_Totals.FileName = Dir()
                End While
            End With
            Return True
        End Function

        Public Overrides Function ProcessFile(FileName As String, Optional Totals As Summary = Nothing) As Boolean
            MyBase.ProcessFile(FileName, Totals)
            m_Totals.ItemCount = 0

            RaiseLogEvent("NCR X12 945 processing has not been implemented.",
                          DataExchange.Log.EntryType.ErrorNote)
            RaiseLogEvent("failure", DataExchange.Log.EntryType.InformationNote)
            Return False
        End Function


        ''' <summary>
        ''' Only the first 180 characters are read. The file qualifies when it starts with ISA and
        ''' the chain of SplitAt calls on "~" and "ST*" leaves text beginning with "945".
        ''' </summary>
        Private Function IsNCRX12945File(FileName As String) As Boolean
            Dim s As String = EDIShared.File_ReadCharacters(FileName, 180)

            Return s.StartsWithThis("ISA", True) AndAlso
                    (s.SplitAt("~", False, False, True).RightHalf.SplitAt("~", False, False, True).RightHalf.SplitAt("ST*", False, False, True).RightHalf.StartsWith("945"))
        End Function

    End Class
End Namespace
