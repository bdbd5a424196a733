Namespace SkClasses.Common

    ''' <summary>Connection strings of the Access databases the programs open through OleDb.</summary>
    Public Class Access

        ''' <summary>
        ''' An OleDb connection string for an Access/ACE (or Jet) database: provider and data source, the
        ''' workgroup file with its user and password when one is given, and the database password.
        ''' </summary>
        Public Function Get_ConnectionString(ByVal strProvider As String, ByVal strDataSource As String, ByVal strWorkgroupFile As String,
                                             ByVal strDatabasePassword As String, ByVal strUserID As String, ByVal strPassword As String) As String
            Dim b As New System.Data.Common.DbConnectionStringBuilder
            b("Provider") = strProvider
            b("Data Source") = strDataSource
            If Not String.IsNullOrEmpty(strWorkgroupFile) Then
                b("Jet OLEDB:System database") = strWorkgroupFile
                If Not String.IsNullOrEmpty(strUserID) Then b("User ID") = strUserID
                If Not String.IsNullOrEmpty(strPassword) Then b("Password") = strPassword
            End If
            If Not String.IsNullOrEmpty(strDatabasePassword) Then b("Jet OLEDB:Database Password") = strDatabasePassword
            Return b.ConnectionString
        End Function

    End Class

End Namespace
