' Builds a regex matching one single-sourcing block: a start marker, a body, then an end marker.
Namespace Setting

    Public Class SingleSourcing


        '		<!-- SST {TagCode} START -->
        '		Hello World!
        '		<!-- SSP name="" -->
        '		<!-- SSP value="" -->
        '		<!-- SST {TagCode} END -->

        Public Const TagStrStartRegEx As String = "(?:{SST <!-- SST )(?<TagCodeStart>(\w+?))(?: START -->)"
        Public Const TagStrEndRegEx As String = "(?:<!-- SST )(?<TagCodeEnd>(\w+?))(?: END --> SST})"

        ''' <summary>
        ''' A value cannot contain a double quote, so its lazy match stops at the closing quote.
        ''' </summary>
        Public Const TagStrParamRegEx As String = "(?:<!-- SSP )(?<ParamName>(\w+?))(?:=\"")(?<ParamValue>([^\""]+?))(?:\"" -->)"

        ''' <summary>
        ''' The body allows only letters, underscores, &amp;, ;, whitespace or parameter comments,
        ''' and the start and end codes need not match.
        ''' </summary>
        Public Const TagStrRegEx As String = "(?<TagStart>" & TagStrStartRegEx & ")" & _
                                    "(?<TagInStr>([a-zA-Z_&;\s]|(" & TagStrParamRegEx & "))*)" & _
                                    "(?<TagEnd>" & TagStrEndRegEx & ")"

    End Class

End Namespace
