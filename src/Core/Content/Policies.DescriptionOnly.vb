Imports TorriTra.IXNOTRO.DataLayer
Imports TorriTra.IXNOTRO.Core.Content

Namespace TorriTra.IXNOTRO.Core.ContentServices

    Partial Public Class Policies

        ''' <summary>
        ''' Sets the text of one kind of policy kept without headings (the message templates, the
        ''' shipping and return texts): the first section takes the text and the kind's other
        ''' sections are removed, so GetDescriptionOnlyByType gives it back; a kind with no section
        ''' gets one.
        ''' </summary>
        Public Shared Function UpdateDescriptionOnlyByType(ByVal policyType As PolicyTypes, ByVal description As String) As Boolean
            Dim firstID As Object = Db.Scalar("SELECT ID FROM bvc_Policy WHERE PolicyType = @p0 ORDER BY SortOrder, ID LIMIT 1", CInt(policyType))
            If firstID Is Nothing Then
                Db.Insert("INSERT INTO bvc_Policy (PolicyType, Name, Description, SortOrder) VALUES (@p0, '', @p1, 1)", CInt(policyType), description & "")
                Return True
            End If
            Db.Execute("UPDATE bvc_Policy SET Description = @p0 WHERE ID = @p1", description & "", CInt(firstID))
            Db.Execute("DELETE FROM bvc_Policy WHERE PolicyType = @p0 AND ID <> @p1", CInt(policyType), CInt(firstID))
            Return True
        End Function

    End Class

End Namespace
