Namespace Passwordstate

    ''' <summary>
    ''' The Password Validation Scripts.
    ''' </summary>
    Public Class Script

        ''' <summary>
        ''' The scripts named ScriptName, or all when it is empty: every one with ShowAll, else the
        ''' inbuilt ones with ShowInbuilt and the custom ones with ShowCustom.
        ''' </summary>
        Public Shared Function QueryValidationScripts(ByVal ScriptName As String, ByVal ShowAll As Boolean, ByVal ShowInbuilt As Boolean, ByVal ShowCustom As Boolean) As DataTable

            Return Database.Query("SELECT ScriptID, ScriptName, ScriptDescription, Author, UpdatedBy, LastUpdated, UsageCount, Inbuilt FROM ValidationScripts " &
                "WHERE (@ScriptName = '' OR ScriptName = @ScriptName) AND (@ShowAll OR (@ShowInbuilt AND Inbuilt) OR (@ShowCustom AND NOT Inbuilt)) ORDER BY ScriptName",
                "@ScriptName", ScriptName, "@ShowAll", ShowAll, "@ShowInbuilt", ShowInbuilt, "@ShowCustom", ShowCustom)

        End Function

        Public Shared Sub RestoreValidationScript(ByVal ScriptID As Integer, ByVal ScriptName As String)

            Database.Execute("UPDATE ValidationScripts SET Script = DefaultScript, UpdatedBy = @UpdatedBy, LastUpdated = @LastUpdated WHERE ScriptID = @ScriptID",
                "@UpdatedBy", Common.UserID, "@LastUpdated", DateTime.Now, "@ScriptID", ScriptID)

        End Sub

        Public Shared Sub DeletePasswordValidationScript(ByVal ScriptID As Integer, ByVal ScriptName As String)

            Database.Execute("DELETE FROM ValidationScripts WHERE ScriptID = @ScriptID", "@ScriptID", ScriptID)

        End Sub

    End Class

End Namespace
