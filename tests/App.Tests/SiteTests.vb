' Site's settings come from this assembly's App.config, as they come from the calling program's.
Public Class SiteTests

    <Fact>
    Public Sub Settings_come_from_the_callers_AppSettings_converted_and_aligned()
        ' Each setting is converted from its App.config string: the server type to an EServerType
        ' value, the two sizes to integers.
        Assert.Equal(EServerType.Production, Site.WCMS_SERVER_TYPE)
        Assert.Equal(24, Site.ENCRYPT_KEYLENTH)
        Assert.Equal(3, Site.SITEMAP_MAX_LEVEL)
        Assert.Equal("/srv/export", Site.Get_Export_path)
        ' The lists are compared against Object arrays, the element type their ToArray returns in
        ' these assertions.
        Assert.Equal(New Object() {"/srv/one", "/srv/two"}, Site.REMOTE_FILE_PATH_HTML_LIST.ToArray())
        Assert.Equal(New Object() {"one.example.org", "two.example.org"}, Site.REMOTE_HTTP_HOST_HTML_LIST.ToArray())
        ' The missing second mirror keeps its place, so index 1 still means the second remote.
        Assert.Equal(New Object() {"mirror.example.org/one", Nothing}, Site.REMOTE_HTTP_MIVEVIO_HOST_HTML_LIST.ToArray())
    End Sub

    ' Runs in a domain of its own, since Site reads its configuration once per domain.
    Public Class OtherConfiguration
        Inherits MarshalByRefObject
        ''' <summary>
        ''' Runs inside the other domain, so Site is read there from the temporary config; only the
        ''' three counts travel back across the proxy.
        ''' </summary>
        Public Function RemoteListCounts() As Integer()
            Return New Integer() {Site.REMOTE_FILE_PATH_HTML_LIST.Count, Site.REMOTE_HTTP_HOST_HTML_LIST.Count, Site.REMOTE_HTTP_MIVEVIO_HOST_HTML_LIST.Count}
        End Function
    End Class

    <Fact>
    Public Sub A_missing_remote_count_gives_empty_lists()
        ' The temporary config has a first remote path but no count of remotes, and the assertion
        ' below shows that this yields three empty lists rather than one entry.
        Dim sConfig As String = Path.GetTempFileName()
        File.WriteAllText(sConfig, "<configuration><appSettings><add key=""REMOTE_FILE_PATH_HTML_1"" value=""/srv/one"" />" &
                          "<add key=""ENCRYPT_KEYLENTH"" value=""8"" /><add key=""SITEMAP_MAX_LEVEL"" value=""2"" /></appSettings></configuration>")
        ' The new domain loads the test assembly from the same folder but reads the temporary file
        ' as its configuration.
        Dim oSetup As New AppDomainSetup With {.ApplicationBase = AppDomain.CurrentDomain.BaseDirectory, .ConfigurationFile = sConfig}
        Dim oDomain As AppDomain = AppDomain.CreateDomain("other configuration", Nothing, oSetup)
        Try
            ' CreateInstanceAndUnwrap hands back a proxy, so RemoteListCounts executes in the
            ' other domain.
            Dim oOther As OtherConfiguration = oDomain.CreateInstanceAndUnwrap(GetType(OtherConfiguration).Assembly.FullName, GetType(OtherConfiguration).FullName)
            Assert.Equal(New Integer() {0, 0, 0}, oOther.RemoteListCounts())
        Finally
            ' Finally unloads the domain and deletes the file even when the assertion fails.
            AppDomain.Unload(oDomain)
            File.Delete(sConfig)
        End Try
    End Sub

    <Fact>
    Public Sub Manager_lists_and_their_status()
        ' MY_PROFILE is the only default manager; the four admin-only managers come back in this
        ' order.
        Assert.Equal(New Object() {"MY_PROFILE"}, Site.GetDefaultManagerList().ToArray())
        Assert.Equal(New Object() {"SECURITY_MANAGER", "WORKFLOW_MANAGER", "LOG_MANAGER", "TEMPLATE_MANAGER"}, Site.GetAdminOnlyManagerList().ToArray())
        Assert.True(Site.GetManagerStatus("MY_PROFILE"))
        Assert.True(Site.GetManagerStatus("LOG_MANAGER"))
        ' A name on neither list, such as FILE_MANAGER, is off.
        Assert.False(Site.GetManagerStatus("FILE_MANAGER"))
        ' A fresh list each call: a caller's change reaches no one else.
        Site.GetDefaultManagerList().Clear()
        ' After Clear, a new call still returns one entry, which shows each call builds its own
        ' list.
        Assert.Equal(1, Site.GetDefaultManagerList().Count)
    End Sub

    <Fact>
    Public Sub Unknown_names_and_NO_MANAGER_are_off()
        Assert.False(Site.GetManagerStatus("NO_MANAGER"))
        Assert.False(Site.GetManagerStatus("NOT_A_MANAGER"))
        ' Nothing gives False rather than an exception.
        Assert.False(Site.GetManagerStatus(Nothing))
    End Sub

    <Fact>
    Public Sub Status_strings_for_active_and_inactive_only()
        Assert.Equal("Active", Site.GetStatusString("A"))
        Assert.Equal("Inactive", Site.GetStatusString("I"))
        ' GetStatusString has no string for the BLOCKED code and returns Nothing.
        Assert.Null(Site.GetStatusString(Site.BLOCKED))
    End Sub

    <Fact>
    Public Sub Required_member_fields_leave_out_name()
        Assert.True(Site.IsMemerRequiredField("email"))
        Assert.True(Site.IsMemerRequiredField("occupation"))
        Assert.False(Site.IsMemerRequiredField("name"))
        ' The lookup is case-sensitive, so "EMAIL" is not required although "email" is.
        Assert.False(Site.IsMemerRequiredField("EMAIL"))
        Assert.False(Site.IsMemerRequiredField(Nothing))
    End Sub

End Class
