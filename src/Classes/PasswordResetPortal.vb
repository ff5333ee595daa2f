Namespace PasswordState.PasswordResetPortal

    Public Class SystemSetting

        ' The value of the page's radio list for the stored choice.
        Public Shared Function GetBadPasswordsDatabaseType() As String
            ' Reads only the first row of systemsettings, so that table needs at least one row; a
            ' true usepwned gives "Pwned" and a false one gives "Bad Passwords".
            Return If(Query("SELECT usepwned FROM systemsettings").Rows(0)("usepwned"), "Pwned", "Bad Passwords")
        End Function

        Public Shared Sub UpdateBadPasswordsDatabaseType(usePwned As Boolean)
            ' Has no WHERE clause, so it sets the flag on every row of systemsettings;
            ' GetBadPasswordsDatabaseType reads it back from the first row.
            Query("UPDATE systemsettings SET usepwned = @p0", usePwned)
        End Sub

    End Class

    Public Class BadPassword

        ' Every bad password that holds all of the terms; {""} returns them all.
        Public Shared Function QueryBadPasswords_Admin(terms As String()) As DataTable
            ' strpos is case-sensitive, so terms {"ab","c"} match "xabc" but not "ABC"; an empty
            ' array makes bool_and null and returns no rows; CObj keeps the array as the single
            ' parameter @p0.
            Dim table = Query("SELECT badpasswordid AS ""BadPasswordID"", badpassword AS ""BadPassword"" FROM badpasswords " &
                              "WHERE (SELECT bool_and(strpos(badpassword, term) > 0) FROM unnest(@p0) term) ORDER BY badpasswordid", CObj(terms))
            ' CreateCSVfile names the download after TableName when it is given no file name,
            ' which gives "BadPasswords.csv".
            table.TableName = "BadPasswords"
            Return table
        End Function

        Public Shared Sub DeleteBadPassword(badPasswordID As Integer)
            Query("DELETE FROM badpasswords WHERE badpasswordid = @p0", badPasswordID)
        End Sub

        Public Shared Sub AddBadPassword(badPassword As String)
            Query("INSERT INTO badpasswords (badpassword) VALUES (@p0)", badPassword)
        End Sub

    End Class

End Namespace
