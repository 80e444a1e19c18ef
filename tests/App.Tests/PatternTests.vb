' The HTML patterns, with the hosts of App.config: www.example.org and its mirror mirror.example.org.
Public Class PatternTests

    ''' <summary>
    ''' Joins the four link groups with "|" so one array assertion checks them all; an empty group
    ''' still takes its place, as in the trailing "|" of a link with no anchor.
    ''' </summary>
    Private Shared Function Links(ByVal sPattern As String, ByVal sHtml As String) As String()
        Return Regex.Matches(sHtml, sPattern).Cast(Of Match)().Select(Function(m) m.Groups("SERVER").Value & "|" & m.Groups("URL").Value & "|" & m.Groups("PARAM").Value & "|" & m.Groups("ANCHOR").Value).ToArray()
    End Function

    ''' <summary>
    ''' The group names are passed in because HTMLGen uses NAME and VALUE while the tag patterns use
    ''' ParamName and ParamValue.
    ''' </summary>
    Private Shared Function Params(ByVal sPattern As String, ByVal sText As String, ByVal sName As String, ByVal sValue As String) As String()
        Return Regex.Matches(sText, sPattern).Cast(Of Match)().Select(Function(m) m.Groups(sName).Value & "=" & m.Groups(sValue).Value).ToArray()
    End Function

    <Fact>
    Public Sub Node_links_on_the_host_its_mirror_and_the_root()
        ' Four links go in but three come out: the link to a foreign host is not matched, and the
        ' root-relative one matches with an empty SERVER.
        Dim sHtml As String = "<a href=""http://www.example.org/index.aspx?node=1#top"">" &
                              "<a href='http://mirror.example.org/gb/www.example.org/index.aspx?node=2'>" &
                              "<a href=""/index.aspx?node=3""><a href=""http://elsewhere.example.com/index.aspx?node=4"">"
        Assert.Equal(New String() {
            "http://www.example.org|http://www.example.org/index.aspx?node=1#top|node=1|top",
            "http://mirror.example.org/gb/www.example.org|http://mirror.example.org/gb/www.example.org/index.aspx?node=2|node=2|",
            "|/index.aspx?node=3|node=3|"}, Links(HTMLGen.NodeURLRegEx, sHtml))
    End Sub

    <Fact>
    Public Sub Links_with_escaped_quotes_inside_script_strings()
        ' Each "" is one quote, so the script text holds \" around the URL; the pattern accepts a
        ' backslash-escaped quote as the delimiter.
        Dim sScript As String = "var s = ""<a href=\""http://www.example.org/index.aspx?node=5\"">"";"
        Assert.Equal(New String() {"http://www.example.org|http://www.example.org/index.aspx?node=5|node=5|"}, Links(HTMLGen.NodeURLRegEx, sScript))
        ' The same holds for escaped single quotes, and a relative URL with no leading slash still
        ' matches, with an empty SERVER.
        Assert.Equal(New String() {"|template_js.aspx?tpl=menu|tpl=menu|"}, Links(HTMLGen.TemplateJSURLRegEx, "x = '\'template_js.aspx?tpl=menu\''"))
    End Sub

    <Fact>
    Public Sub Parameters_split_on_ampersands_and_html_encoded_ampersands()
        ' "&amp;" splits like "&", and "page=" with nothing after it still yields a pair with an
        ' empty value.
        Assert.Equal(New String() {"node=12", "lang=en", "page="}, Params(HTMLGen.ParamRegEx, "node=12&amp;lang=en&page=", "NAME", "VALUE"))
    End Sub

    <Fact>
    Public Sub Single_sourcing_blocks_and_their_parameters()
        ' A block is wrapped in "{SST" and "SST}", its markers sit in HTML comments, and each
        ' parameter is an "<!-- SSP ... -->" comment whose quoted value keeps its space.
        Dim sBlock As String = "{SST <!-- SST Banner START -->" & vbCrLf & "<!-- SSP title=""Hello World"" -->" & vbCrLf & "<!-- SST Banner END --> SST}"
        Dim oMatch As Match = Regex.Match(sBlock, SingleSourcing.TagStrRegEx)
        Assert.Equal("Banner", oMatch.Groups("TagCodeStart").Value)
        Assert.Equal(New String() {"title=Hello World"}, Params(SingleSourcing.TagStrParamRegEx, oMatch.Groups("TagInStr").Value, "ParamName", "ParamValue"))
        ' Without the braces around the markers, or with a digit between them, there is no block.
        Assert.False(Regex.IsMatch("<!-- SST Banner START --><!-- SST Banner END -->", SingleSourcing.TagStrRegEx))
        ' A digit right after the start marker is enough to stop the block matching.
        Assert.False(Regex.IsMatch("{SST <!-- SST Banner START -->2<!-- SST Banner END --> SST}", SingleSourcing.TagStrRegEx))
    End Sub

    <Fact>
    Public Sub A_start_code_need_not_match_its_end_code()
        ' The start and end codes are captured in separate groups and need not be equal.
        Dim oMatch As Match = Regex.Match("{SST <!-- SST Top START --> <!-- SST Bottom END --> SST}", SingleSourcing.TagStrRegEx)
        Assert.True(oMatch.Success)
        Assert.Equal("Top", oMatch.Groups("TagCodeStart").Value)
        Assert.Equal("Bottom", oMatch.Groups("TagCodeEnd").Value)
    End Sub

    <Fact>
    Public Sub Template_tags_with_their_code_and_parameters()
        ' "&nbsp;" after TOT counts as the space, and the name parameter becomes TagCode, so only
        ' count remains in the first tag's parameters.
        Dim oMatches As MatchCollection = Regex.Matches("<p>{TOT&nbsp;name=^News^ count=^5^}</p>{TOT name=^Menu^}", Templet.TagStrRegEx)
        Assert.Equal(New String() {"News", "Menu"}, oMatches.Cast(Of Match)().Select(Function(m) m.Groups("TagCode").Value).ToArray())
        Assert.Equal(New String() {"count=5"}, Params(Templet.TagStrParamRegEx, oMatches(0).Groups("TagInStr").Value, "ParamName", "ParamValue"))
        ' A tag that never closes is no tag, however many spaces follow it.
        Assert.False(Regex.Match("{TOT name=^News^" & New String(" "c, 40), Templet.TagStrRegEx, RegexOptions.None, TimeSpan.FromSeconds(5)).Success)
    End Sub

    <Fact>
    Public Sub A_caret_ends_a_template_parameter()
        ' A parameter value ends at the first caret, so "title=^a^b^" gives "title=a" and the
        ' stray "b^" forms no parameter.
        Dim oMatch As Match = Regex.Match("{TOT name=^List^ title=^a^b^ size=^2^}", Templet.TagStrRegEx)
        Assert.Equal(New String() {"title=a", "size=2"}, Params(Templet.TagStrParamRegEx, oMatch.Groups("TagInStr").Value, "ParamName", "ParamValue"))
    End Sub

End Class
