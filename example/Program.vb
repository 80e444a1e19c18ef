' Shows the site settings read from App.config, the manager and status rules, and what the HTML
' patterns find in the file named on the command line (for instance page.html).
Module Program
    ''' <summary>
    ''' Writes only to the console: the settings and rules first, then, when a path is given, every
    ''' link, block and tag the patterns find in that file, each followed by its parameters.
    ''' </summary>
    Sub Main(ByVal args() As String)
        Console.WriteLine("WCMS_SERVER_TYPE: {0}", Site.WCMS_SERVER_TYPE)
        Console.WriteLine("ENCRYPT_KEYLENTH: {0}, SITEMAP_MAX_LEVEL: {1}", Site.ENCRYPT_KEYLENTH, Site.SITEMAP_MAX_LEVEL)
        ' The three remote lists are indexed together, so this loop relies on them having equal
        ' length; a remote with no mirror keeps its place as Nothing, which the format prints as
        ' an empty string.
        For i As Integer = 0 To Site.REMOTE_FILE_PATH_HTML_LIST.Count - 1
            Console.WriteLine("Remote {0}: path={1} host={2} mirror={3}", i + 1, Site.REMOTE_FILE_PATH_HTML_LIST(i), Site.REMOTE_HTTP_HOST_HTML_LIST(i), Site.REMOTE_HTTP_MIVEVIO_HOST_HTML_LIST(i))
        Next

        ' Per the tests, the default list holds only MY_PROFILE, and every name on either list
        ' reports True.
        For Each sName As String In Site.GetDefaultManagerList()
            Console.WriteLine("Default manager {0}: {1}", sName, Site.GetManagerStatus(sName))
        Next
        For Each sName As String In Site.GetAdminOnlyManagerList()
            Console.WriteLine("Admin-only manager {0}: {1}", sName, Site.GetManagerStatus(sName))
        Next
        ' Only "A" and "I" have strings; any other code, BLOCKED included, gives Nothing.
        Console.WriteLine("Status A: {0}, I: {1}", Site.GetStatusString("A"), Site.GetStatusString("I"))
        ' Per the tests "email" is required and "name" is not, so this prints False for "name".
        For Each sCode As String In New String() {"name", "email", "dob"}
            Console.WriteLine("Required field {0}: {1}", sCode, Site.IsMemerRequiredField(sCode))
        Next

        ' With no argument the run ends after the settings.
        If args.Length = 0 Then Return
        Dim sHtml As String = File.ReadAllText(args(0))
        ' Both link patterns use the same group names, so one loop serves both; a group that took
        ' no part in a match gives an empty Value.
        For Each sPattern As String In New String() {HTMLGen.NodeURLRegEx, HTMLGen.TemplateJSURLRegEx}
            For Each oLink As Match In Regex.Matches(sHtml, sPattern)
                Console.WriteLine("Link: server={0} url={1} anchor={2}", oLink.Groups("SERVER").Value, oLink.Groups("URL").Value, oLink.Groups("ANCHOR").Value)
                ' The PARAM text is split into pairs on both "&" and "&amp;".
                For Each oParam As Match In Regex.Matches(oLink.Groups("PARAM").Value, HTMLGen.ParamRegEx)
                    Console.WriteLine("  {0} = {1}", oParam.Groups("NAME").Value, oParam.Groups("VALUE").Value)
                Next
            Next
        Next
        ' A block's start and end codes may differ; only the start code is printed here.
        For Each oTag As Match In Regex.Matches(sHtml, SingleSourcing.TagStrRegEx)
            Console.WriteLine("Single-sourcing block: {0}", oTag.Groups("TagCodeStart").Value)
            For Each oParam As Match In Regex.Matches(oTag.Groups("TagInStr").Value, SingleSourcing.TagStrParamRegEx)
                Console.WriteLine("  {0} = {1}", oParam.Groups("ParamName").Value, oParam.Groups("ParamValue").Value)
            Next
        Next
        ' The tag's name parameter becomes TagCode and, as the tests show, is not listed again
        ' among the parameters.
        For Each oTag As Match In Regex.Matches(sHtml, Templet.TagStrRegEx)
            Console.WriteLine("Template tag: {0}", oTag.Groups("TagCode").Value)
            For Each oParam As Match In Regex.Matches(oTag.Groups("TagInStr").Value, Templet.TagStrParamRegEx)
                Console.WriteLine("  {0} = {1}", oParam.Groups("ParamName").Value, oParam.Groups("ParamValue").Value)
            Next
        Next
    End Sub
End Module
