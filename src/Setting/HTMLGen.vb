' Defines server kinds and regex patterns that find quoted page links in markup and split their
' query strings.
Namespace Setting
Public Enum EServerType
    Null        '= 0
    Staging     '= 1
    Production  '= 2
End Enum


Public Class HTMLGen


    ''' <summary>
    ''' The URL prefix may be either absolute host form or a single root slash, and quotes may be
    ''' backslash-escaped.
    ''' </summary>
    Public Shared NodeURLRegEx = "(\\)?[""'](?<URL>(?:(?:(?<SERVER>(http://" & Site.HTTP_HOST_RE & ")|(http://" & Site.HTTP_MIVEVIO_HOST_RE & "/gb/" & Site.HTTP_HOST_RE & "))/)|(?<ROOTSLASH>/))?index.aspx\?(?<PARAM>[^""'\\>#]*)(#(?<ANCHOR>[^""'>#]*))?)(\\)?[""']"

    Public Shared TemplateJSURLRegEx = "(\\)?[""'](?<URL>(?:(?:(?<SERVER>(http://" & Site.HTTP_HOST_RE & ")|(http://" & Site.HTTP_MIVEVIO_HOST_RE & "/gb/" & Site.HTTP_HOST_RE & "))/)|(?<ROOTSLASH>/))?template_js.aspx\?(?<PARAM>[^""'\\>#]*))(\\)?[""']"

    ''' <summary>
    ''' A pair follows a bare &amp; not before "a", or &amp;amp;, so raw and escaped queries both
    ''' split.
    ''' </summary>
    Public Shared ParamRegEx = "(?:(&(?!a))|(&amp;))?(?<NAME>[^&=]*)=(?<VALUE>[^&=]*)?"


End Class

End Namespace
