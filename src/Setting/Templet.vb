Namespace Setting
Public Class Templet
    'TagCode : 기존 문법 변환 지원안함, TagCode~ 변환, 명확히 att=^value^ ^을 넣어준다, 코드제거 ⇒ 태그코드나 속성에 ^가 들어가면 깨진다
    Public Const TagStrStartRegEx As String = "(?:{TOT(((&nbsp;)|\s)+?)name=\^)(?<TagCode>(\w+?))(?:\^)"
    Public Const TagStrEndRegEx As String = "(?:})"
    ''' <summary>
    ''' A parameter value cannot contain a caret.
    ''' </summary>
    Public Const TagStrParamRegEx As String = "(?:(((&nbsp;)|\s)+?))(?<ParamName>(\w+?))(?:=\^)(?<ParamValue>([^\^]+?))(?:\^)"
    ''' <summary>
    ''' The lazy content match ends each tag at its first closing brace.
    ''' </summary>
    Public Const TagStrRegEx As String = "(?<TagStart>(?:{TOT(((&nbsp;)|\s)+?)name=\^)(?<TagCode>(\w+?))(?:\^))(?<TagInStr>(.|\n)*?)(?<TagEnd>(?:}))"
End Class
End Namespace
