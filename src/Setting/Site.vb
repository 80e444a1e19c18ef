' Holds the site's settings as shared members of one class. Most values are read from the
' application's appSettings when the type is first touched, and a few are fixed in code. Shared
' fields initialize in textual order, so a lookup failure in any initializer makes the whole type
' unusable. The helper functions turn manager and status codes into flags and labels. The member
' required-field list is built lazily under a lock, and the same instance is handed to every
' caller.
Imports System.Configuration

Namespace Setting
	''' <summary>
	''' Only shared members are declared, so callers read values as Site.NAME and never need an
	''' instance. Values fixed in code stay as written for the life of the process; the appSettings
	''' values are looked up once.
	''' </summary>
	Public Class Site
		'*********
		'Databases
		'*********
		Public Shared DB_CONNECTION_STRING As String = ConfigurationSettings.AppSettings("DB_CONNECTION_STRING")
		Public Shared DB_CONNECTION_STRING_SQL As String = ConfigurationSettings.AppSettings("DB_CONNECTION_STRING_SQL")
		Public Shared DB_CONNECTION_STRING_SQL_STAT As String = ConfigurationSettings.AppSettings("DB_CONNECTION_STRING_SQL_STAT")
        ''' <summary>
        ''' These export settings are kept as separate server, database, user and password parts
        ''' instead of one connection string, so whoever uses them has to assemble the connection.
        ''' </summary>
        Public Shared DB_CONNECTION_STRING_SQL_EXPORT_SERVER As String = ConfigurationSettings.AppSettings("DB_CONNECTION_STRING_SQL_EXPORT_SERVER")
        Public Shared DB_CONNECTION_STRING_SQL_EXPORT_DB As String = ConfigurationSettings.AppSettings("DB_CONNECTION_STRING_SQL_EXPORT_DB")
        Public Shared DB_CONNECTION_STRING_SQL_EXPORT_DATEDB As String = ConfigurationSettings.AppSettings("DB_CONNECTION_STRING_SQL_EXPORT_DATEDB")

        Public Shared DB_CONNECTION_STRING_SQL_EXPORT_USER As String = ConfigurationSettings.AppSettings("DB_CONNECTION_STRING_SQL_EXPORT_USER")
        Public Shared DB_CONNECTION_STRING_SQL_EXPORT_PASSWORD As String = ConfigurationSettings.AppSettings("DB_CONNECTION_STRING_SQL_EXPORT_PASSWORD")

		''' <summary>
		''' Each of these fields holds a separate connection string for its own database. Pick the
		''' one that matches the data being queried, because nothing here links one to another.
		''' </summary>
		Public Shared DB_SCHOOL_CONNECTION_STRING_SQL As String = ConfigurationSettings.AppSettings("DB_SCHOOL_CONNECTION_STRING_SQL")
        Public Shared DB_SMC_CONNECTION_STRING_SQL As String = ConfigurationSettings.AppSettings("DB_SMC_CONNECTION_STRING_SQL")
        Public Shared DB_NCR_CONNECTION_STRING_SQL As String = ConfigurationSettings.AppSettings("DB_NCR_CONNECTION_STRING_SQL")
        Public Shared DB_POSTSEC_CONNECTION_STRING_SQL As String = ConfigurationSettings.AppSettings("DB_POSTSEC_CONNECTION_STRING_SQL")
        Public Shared DB_CONEDU_CONNECTION_STRING_SQL As String = ConfigurationSettings.AppSettings("DB_CONEDU_CONNECTION_STRING_SQL")
        Public Shared DB_SG_CONNECTION_STRING_SQL As String = ConfigurationSettings.AppSettings("DB_SG_CONNECTION_STRING_SQL")
        Public Shared DB_IVRS_CONNECTION_STRING_SQL As String = ConfigurationSettings.AppSettings("DB_IVRS_CONNECTION_STRING_SQL")
		Public Shared DB_CONNECTION_STRING_ACCESS As String = ConfigurationSettings.AppSettings("DB_CONNECTION_STRING_ACCESS")

		'********
		'File Path
		'********
        Public Shared OUR_PROJECT_FILE_PATH As String = ConfigurationSettings.AppSettings("OUR_PROJECT_FILE_PATH")
        Public Shared Get_Export_path As String = ConfigurationSettings.AppSettings("Export_Path")

		''' <summary>
		''' Fields declared without an As clause are Object, so their values are used late-bound and
		''' a missing key is Nothing typed as Object.
		''' </summary>
		Public Shared FRONT_END_URL = ConfigurationSettings.AppSettings("FRONT_END_URL")
		Public Shared FRONT_END_UM_STAT_TABLE = ConfigurationSettings.AppSettings("FRONT_END_UM_STAT_TABLE")

		'*******************
		'Virtual Directories
		'*******************
		Public Shared WCMS_HOST = ConfigurationSettings.AppSettings("WCMS_HOST")
		Public Shared HTTP_HOST = ConfigurationSettings.AppSettings("HTTP_HOST")
		Public Shared HTTP_HOST_FRONTEND = ConfigurationSettings.AppSettings("HTTP_HOST_FRONTEND")
		Public Shared HTTP_HOST_RE = ConfigurationSettings.AppSettings("HTTP_HOST_RE")
		Public Shared HTTP_HOST_HTML = ConfigurationSettings.AppSettings("HTTP_HOST_HTML")
		Public Shared WCMS_BACKEND = ConfigurationSettings.AppSettings("WCMS_BACKEND")
		''' <summary>
		''' The configured string is converted to the enum numerically, so the setting must hold a
		''' number. A non-numeric value throws while the type initializes, and every later access to
		''' Site then fails too.
		''' </summary>
		Public Shared WCMS_SERVER_TYPE As EServerType = ConfigurationSettings.AppSettings("WCMS_SERVER_TYPE")

		Public Shared HTTP_MIVEVIO_HOST = ConfigurationSettings.AppSettings("HTTP_MIVEVIO_HOST")
		Public Shared HTTP_MIVEVIO_HOST_RE = ConfigurationSettings.AppSettings("HTTP_MIVEVIO_HOST_RE")
		Public Shared HTTP_MIVEVIO_HOST_HTML = ConfigurationSettings.AppSettings("HTTP_MIVEVIO_HOST_HTML")

		Public Shared WCMS_SMTP_HOST = ConfigurationSettings.AppSettings("WCMS_SMTP_HOST")
		''' <summary>
		''' The timeout stays an Object holding the raw string, so callers convert it themselves.
		''' </summary>
		Public Shared WCMS_Session_TimeOut = ConfigurationSettings.AppSettings("WCMS_Session_TimeOut")

		'*****************************
		'Static Token Configuration
		'*****************************
		Public Shared WCMS_ETOKEN = ConfigurationSettings.AppSettings("WCMS_ETOKEN")
		Public Shared WCMS_ETOKEN_LOGIN = ConfigurationSettings.AppSettings("WCMS_ETOKEN_LOGIN")
		Public Shared HTMLGEN_LOG_PATH = ConfigurationSettings.AppSettings("HTMLGEN_LOG_PATH")
		Public Shared DEL_LOG_PATH = ConfigurationSettings.AppSettings("DEL_LOG_PATH")

		Public Shared REMOTE_FRONTEND_PATH = ConfigurationSettings.AppSettings("REMOTE_FRONTEND_PATH")

		Public Shared UPDATE_LIST_EXCLUDE As String = ConfigurationSettings.AppSettings("UPDATE_LIST_EXCLUDE")

		Public Shared UM_PUBLISH_FILE As String = ConfigurationSettings.AppSettings("UM_PUBLISH_FILE")

		Public Shared UM_PRESSRELEASE_PATH As String = ConfigurationSettings.AppSettings("UM_PRESSRELEASE_PATH")


		Public Shared HttpRootPath As String = ConfigurationSettings.AppSettings("HttpRootPath")
		Public Shared UM_ARTICLE_PATH As String = ConfigurationSettings.AppSettings("UM_ARTICLE_PATH")
		Public Shared UM_ARTICLE_FRONTEND As String = ConfigurationSettings.AppSettings("UM_ARTICLE_FRONTEND")

		Public Shared UM_ARTICLE_FRONTEND_FILE As String = ConfigurationSettings.AppSettings("UM_ARTICLE_FRONTEND_FILE")

		Public Shared FRONT_END_ELEMENT_ROOT As String = ConfigurationSettings.AppSettings("FRONT_END_ELEMENT_ROOT")
		Public Shared ELEMENT_FRONTEND As String = ConfigurationSettings.AppSettings("ELEMENT_FRONTEND")


		'*****************************
		'WCMS Basic Configuration
		'*****************************
		Public Shared WCMS_TODAY_IS_ACTIVE = True
		''' <summary>
		''' Unlike most members, this value is fixed in code rather than read from configuration.
		''' </summary>
		Public Shared WCMS_TODAY_DURATION As Integer = 10

		''' <summary>
		''' These start out empty, and because they are public and mutable, any code can overwrite
		''' them for the whole process.
		''' </summary>
		Public Shared WCMS_GLOBAL_TITLE = ""
		Public Shared WCMS_UPLOAD_ROOT = ""
		Public Shared WCMS_TEMPLATE_ROOT = ""
		Public Shared WCMS_MAIL_SERVER = ""

		Public Shared WCMS_CLIENT = "Contoso"
		Public Shared WCMS_TITLE = "WEB Content Management System"
		Public Shared WCMS_VERSION = "1.0"

		Public Shared PUBLICATION_WHATNEWS_ENG = ConfigurationSettings.AppSettings("PUBLICATION_WHATNEWS_ENG")
		Public Shared PUBLICATION_WHATNEWS_CHI = ConfigurationSettings.AppSettings("PUBLICATION_WHATNEWS_CHI")

		''' <summary>
		''' These are numeric manager identifiers. They run 0 to 13 in sequence, with 97 set apart
		''' from the rest. The matching string codes used by GetManagerStatus are separate literals
		''' and are not derived from these numbers.
		''' </summary>
		Public Shared NO_MANAGER = 0
		Public Shared MY_PROFILE = 1
		Public Shared SITE_MANAGER = 2
		Public Shared CONTENT_MANAGER = 3
		Public Shared SECURITY_MANAGER = 4
		Public Shared WORKFLOW_MANAGER = 5
		Public Shared FILE_MANAGER = 6
		Public Shared UTILITY_MANAGER = 7
		Public Shared TASK_MANAGER = 8
		Public Shared LOG_MANAGER = 9
		Public Shared MEMBERSHIP_MANAGER = 10
		Public Shared TEMPLATE_MANAGER = 11
        Public Shared PRODUCT_MANAGER = 12
        Public Shared SINGLESOURCING_MANAGER = 13
        Public Shared UTILMAN_SPEC_EDU = 97
		''' <summary>
		''' Each flag is looked up by GetManagerStatus through its string code. Switching a flag
		''' here changes that status for every caller of GetManagerStatus.
		''' </summary>
		Public Shared MY_PROFILE_IS_ACTIVE = True
		Public Shared SITE_MANAGER_IS_ACTIVE = True
		Public Shared CONTENT_MANAGER_IS_ACTIVE = True
		Public Shared SECURITY_MANAGER_IS_ACTIVE = True
		Public Shared WORKFLOW_MANAGER_IS_ACTIVE = True
		Public Shared FILE_MANAGER_IS_ACTIVE = False
		Public Shared UTILITY_MANAGER_IS_ACTIVE = True
		Public Shared TASK_MANAGER_IS_ACTIVE = True
		Public Shared LOG_MANAGER_IS_ACTIVE = True
		Public Shared MEMBERSHIP_MANAGER_IS_ACTIVE = True
		Public Shared TEMPLATE_MANAGER_IS_ACTIVE = True
        Public Shared PRODUCT_MANAGER_IS_ACTIVE = False
        Public Shared SINGLESOURCING_MANAGER_IS_ACTIVE = False

        '*******************
        '  06BC
        '*******************
        Public Shared PUBLISH_06BC_IS_ACTIVE As Boolean = False
        '*******************
        '  06BC :: END
        '*******************

		Public Shared REMOTE_FILE_PATH_HTML_LIST As ArrayList = GetRemoteList("REMOTE_FILE_PATH_HTML")
		Public Shared REMOTE_HTTP_HOST_HTML_LIST As ArrayList = GetRemoteList("REMOTE_HTTP_HOST_HTML")
		Public Shared REMOTE_HTTP_MIVEVIO_HOST_HTML_LIST As ArrayList = GetRemoteList("REMOTE_HTTP_MIVEVIO_HOST_HTML")

		''' <summary>
		''' Every encryption setting is read as a raw string, apart from the key length, which is
		''' converted to Integer during initialization.
		''' </summary>
		Public Shared ENCRYPT_UNLOCK_CODE As String = ConfigurationSettings.AppSettings("ENCRYPT_UNLOCK_CODE")
		Public Shared ENCRYPT_KEYFILE_PATH As String = ConfigurationSettings.AppSettings("ENCRYPT_KEYFILE_PATH")
		Public Shared ENCRYPT_TABLE_KEYFILE_PATH As String = ConfigurationSettings.AppSettings("ENCRYPT_TABLE_KEYFILE_PATH")
		Public Shared ENCRYPT_ALGORITHM As String = ConfigurationSettings.AppSettings("ENCRYPT_ALGORITHM")
		''' <summary>
		''' A missing key converts to 0, while a non-numeric value throws during type
		''' initialization.
		''' </summary>
		Public Shared ENCRYPT_KEYLENTH As Integer = ConfigurationSettings.AppSettings("ENCRYPT_KEYLENTH")
		Public Shared ENCRYPT_CHARSET As String = ConfigurationSettings.AppSettings("ENCRYPT_CHARSET")
		Public Shared ENCRYPT_ENCODE_MODE As String = ConfigurationSettings.AppSettings("ENCRYPT_ENCODE_MODE")
		Public Shared ENCRYPT_JAVA_PROGRAM As String = ConfigurationSettings.AppSettings("ENCRYPT_JAVA_PROGRAM")
		Public Shared ENCRYPT_JAVA_PARAM As String = ConfigurationSettings.AppSettings("ENCRYPT_JAVA_PARAM")

		Public Shared NUM_OF_RECORDS As String = ConfigurationSettings.AppSettings("NUM_OF_RECORDS")

		Public Shared CHART_FONT As String = ConfigurationSettings.AppSettings("CHART_FONT")
		Public Shared CHART_LICENSE As String = ConfigurationSettings.AppSettings("CHART_LICENSE")

		''' <summary>
		''' The configuration keys start with a digit, so the field names put that prefix at the end
		''' instead.
		''' </summary>
		Public Shared NODE_ID_06BC As String = ConfigurationSettings.AppSettings("06BC_NODE_ID")
		Public Shared NODE_ID_06BC_PATH As String = ConfigurationSettings.AppSettings("06BC_NODE_ID_PATH")
		Public Shared CONTACT_SMTP = ConfigurationSettings.AppSettings("CONTACT_SMTP")

		Public Shared WCMS_WORKFLOW_NODE_LEVEL = ConfigurationSettings.AppSettings("WCMS_WORKFLOW_NODE_LEVEL")
		Public Shared WEBLOG_FLAG = ConfigurationSettings.AppSettings("WEBLOG_FLAG")
		Public Shared WEBLOG_SERVER_NAME = ConfigurationSettings.AppSettings("WEBLOG_SERVER_NAME")
		Public Shared GLOBAL_TITLE_ENG = ConfigurationSettings.AppSettings("GLOBAL_TITLE_ENG")
		Public Shared GLOBAL_TITLE_CHI = ConfigurationSettings.AppSettings("GLOBAL_TITLE_CHI")

		Public Shared FRONT_END_PATH As String = ConfigurationSettings.AppSettings("FRONT_END_PATH")
		Public Shared FRONT_END_PATH_HTML As String = ConfigurationSettings.AppSettings("FRONT_END_PATH_HTML")

		Public Shared EMAIL_CONTACT_US = ConfigurationSettings.AppSettings("EMAIL_CONTACT_US")
		''' <summary>
		''' Like the key length, this is converted to Integer at load time, so a missing key gives 0
		''' and text that is not a number breaks initialization.
		''' </summary>
		Public Shared SITEMAP_MAX_LEVEL As Integer = ConfigurationSettings.AppSettings("SITEMAP_MAX_LEVEL")

		Public Shared HLMRetry = ConfigurationSettings.AppSettings("HLMRetry")
		Public Shared FRONT_END_UM_ROOT = ConfigurationSettings.AppSettings("FRONT_END_UM_ROOT")

		''' <summary>
		''' Each upload area comes as a set of settings: a file-system path, a public URL, and for
		''' some areas a database path and a file ID. Keep a set consistent when changing one of its
		''' parts.
		''' </summary>
		Public Shared CIRCULAR_DB_UPLOAD_PATH = ConfigurationSettings.AppSettings("CIRCULAR_DB_UPLOAD_PATH")
		Public Shared CIRCULAR_UPLOAD_PATH = ConfigurationSettings.AppSettings("CIRCULAR_UPLOAD_PATH")
		Public Shared CIRCULAR_UPLOAD_URL = ConfigurationSettings.AppSettings("CIRCULAR_UPLOAD_URL")
		Public Shared CIRCULAR_FILE_ID = ConfigurationSettings.AppSettings("CIRCULAR_FILE_ID")

		Public Shared SCHOOL_DB_UPLOAD_PATH = ConfigurationSettings.AppSettings("SCHOOL_DB_UPLOAD_PATH")
		Public Shared SCHOOL_DB_UPLOAD_URL = ConfigurationSettings.AppSettings("SCHOOL_DB_UPLOAD_URL")
		Public Shared SCHOOL_UPLOAD_PATH = ConfigurationSettings.AppSettings("SCHOOL_UPLOAD_PATH")
		Public Shared SCHOOL_UPLOAD_URL = ConfigurationSettings.AppSettings("SCHOOL_UPLOAD_URL")
		Public Shared SCHOOL_FILE_ID = ConfigurationSettings.AppSettings("SCHOOL_FILE_ID")

		Public Shared PUBLICFORM_DB_UPLOAD_PATH = ConfigurationSettings.AppSettings("PUBLICFORM_DB_UPLOAD_PATH")
		Public Shared PUBLICFORM_UPLOAD_PATH = ConfigurationSettings.AppSettings("PUBLICFORM_UPLOAD_PATH")
		Public Shared PUBLICFORM_UPLOAD_URL = ConfigurationSettings.AppSettings("PUBLICFORM_UPLOAD_URL")
		Public Shared PUBLICFORM_FILE_ID = ConfigurationSettings.AppSettings("PUBLICFORM_FILE_ID")

		Public Shared CGS_DB_UPLOAD_PATH = ConfigurationSettings.AppSettings("CGS_DB_UPLOAD_PATH")
		Public Shared CGSHB_DB_UPLOAD_PATH = ConfigurationSettings.AppSettings("CGSHB_DB_UPLOAD_PATH")
		Public Shared PUBLICATION_UPLOAD_PATH = ConfigurationSettings.AppSettings("PUBLICATION_UPLOAD_PATH")
		Public Shared PUBLICATION_UPLOAD_URL = ConfigurationSettings.AppSettings("PUBLICATION_UPLOAD_URL")


		Public Shared SPECIALEDU_LETTER_PATH = ConfigurationSettings.AppSettings("SPECIALEDU_LETTER_PATH")
		Public Shared SPECIALEDU_LETTER_URL = ConfigurationSettings.AppSettings("SPECIALEDU_LETTER_URL")
		Public Shared SPECIALEDU_EXCEL_DATA_URL = ConfigurationSettings.AppSettings("SPECIALEDU_EXCEL_DATA_URL")
		Public Shared SPECIALEDU_EXCEL_ZIP_URL = ConfigurationSettings.AppSettings("SPECIALEDU_EXCEL_ZIP_URL")
		Public Shared SPECIALEDU_SLS_DATA_URL = ConfigurationSettings.AppSettings("SPECIALEDU_SLS_DATA_URL")
		Public Shared SPECIALEDU_SLS_ZIP_URL = ConfigurationSettings.AppSettings("SPECIALEDU_SLS_ZIP_URL")

		'*****************************
		'eToken Configuration
		'*****************************
		Public Shared EToken_KeyPath As String = "3f005f47"
		Public Shared EToken_KeyFileName As String = "a123"

		'*****************************
		'Status Code
		'*****************************
		Public Shared ACTIVE = "A"
		Public Shared INACTIVE = "I"
		Public Shared BLOCKED = "B"
		Public Shared APPROVE = "A"
		Public Shared REJECT = "R"
		Public Shared SAVE = "S"
		Public Shared LAUNCH = "L"
		Public Shared CANCEL = "C"
		Public Shared RESTORE = "E"

		''' <summary>
		''' These are display labels for content state. They are separate from the one-letter status
		''' codes above.
		''' </summary>
		Public Shared STATUS_LIVE = "Live"
		Public Shared STATUS_EXPIRED = "Expired"
		Public Shared STATUS_WORKING = "Working"
		Public Shared STATUS_NULL = "unknown"

		'*****************************
		'File Manager Configuration
		'*****************************
		Public Shared FILE_MANAGER_IFRAME_WIDTH As Integer = 630
		Public Shared FILE_MANAGER_IFRAME_HEIGHT As Integer = 400
		Public Shared FILE_MANAGER_DEFAULT_VIEW As String = "details"

		' DateTime
		Public Shared NEVER_EXPIRE_TIME As System.DateTime = New System.DateTime(2199, 1, 1)
		Public Shared ANCIENT_TIME As System.DateTime = New System.DateTime(1900, 1, 1)


		''' <summary>
		''' These expiry parts stay as Object strings, so any arithmetic on them needs an explicit
		''' conversion.
		''' </summary>
		Public Shared SE_USER_EXPIRY_MONTH = ConfigurationSettings.AppSettings("SE_USER_EXPIRY_MONTH")
		Public Shared SE_USER_EXPIRY_DAY = ConfigurationSettings.AppSettings("SE_USER_EXPIRY_DAY")

		''' <summary>
		''' Each location comes as a pair: a file-system path with backslashes and a URL path with
		''' forward slashes. Change both members of a pair together.
		''' </summary>
		Public Shared FILE_PATH_LIVE As String = "\FileManager\"
		Public Shared FILE_PATH_LIVE_URL As String = "/FileManager/"

		Public Shared Utility_PATH_LIVE As String = "\UtilityManager\"
		Public Shared Utility_PATH_LIVE_URL As String = "/UtilityManager/"

		Public Shared TEMPLATE_URL As String = "/templates"
		Public Shared TEMPLATE_INDEX As String = "\templates\index.aspx"

		''' <summary>
		''' This is a fixed upper bound for a workflow step number.
		''' </summary>
		Public Shared WORKFLOW_STEP_MAX = 999

		''' <summary>
		''' The four lock durations share one value. Each can be tuned on its own because they are
		''' separate fields.
		''' </summary>
		Public Shared OBJECTLOCK_TIME As Integer = 1200
		Public Shared CONTENTLOCK_TIME As Integer = 1200
		Public Shared WORKFLOWLOCK_TIME As Integer = 1200
		Public Shared UTILITYLOCK_TIME As Integer = 1200

		''' <summary>
		''' The email subject texts are fixed in code, not read from configuration.
		''' </summary>
		Public Shared EMAIL_SUBJECT_REQ_APPROVE As String = "Request approval."
		Public Shared EMAIL_SUBJECT_REJECT_BACK As String = "Your request is rejected."
		Public Shared EMAIL_SUBJECT_REJECT_ALTER As String = "Request rejected by other approver."

		Public Shared UM_STAT_CHART_PATH As String = ConfigurationSettings.AppSettings("UM_STAT_CHART_PATH")

#Region "       Remote: Setting "
		''' <summary>
		''' Builds one list per key prefix. REMOTE_PATH_HTML_TOTAL sets how many entries there are,
		''' and the keys prefix_1 through prefix_N are read in order. For example, with a total of 2
		''' and the prefix REMOTE_FILE_PATH_HTML, it reads REMOTE_FILE_PATH_HTML_1 and then
		''' REMOTE_FILE_PATH_HTML_2.
		''' </summary>
		Private Shared Function GetRemoteList(ByVal sInKey As String) As ArrayList
			Dim aReturn As ArrayList = New ArrayList()
			' Without the count key the list comes back empty, which gives callers zero remote
			' targets.
			If Not ConfigurationSettings.AppSettings("REMOTE_PATH_HTML_TOTAL") Is Nothing Then
				Dim i As Integer
				' A count of 0 or less skips the loop. A count that cannot be converted makes CInt
				' throw, and that happens inside a field initializer, so it breaks the whole type.
				For i = 1 To CInt(ConfigurationSettings.AppSettings("REMOTE_PATH_HTML_TOTAL"))
					' A missing indexed key still adds a Nothing entry. This keeps the three lists
					' aligned by position even when one of them has gaps.
					aReturn.Add(ConfigurationSettings.AppSettings(sInKey & "_" & i))
				Next
			End If
			Return aReturn
		End Function
#End Region

#Region "       Manager: Default setting from App Setting "
		''' <summary>
		''' Returns a new list on every call, so callers may change their copy freely. The entry is
		''' a string code that GetManagerStatus recognizes.
		''' </summary>
		Public Shared Function GetDefaultManagerList() As ArrayList
			Dim aReturn As New ArrayList()
			aReturn.Add("MY_PROFILE")
			Return aReturn
		End Function

		''' <summary>
		''' These codes are the same strings that GetManagerStatus switches on. A new admin-only
		''' manager has to be added here and there with the same spelling.
		''' </summary>
		Public Shared Function GetAdminOnlyManagerList() As ArrayList
			Dim aReturn As New ArrayList()
			aReturn.Add("SECURITY_MANAGER")
			aReturn.Add("WORKFLOW_MANAGER")
			aReturn.Add("LOG_MANAGER")
			aReturn.Add("TEMPLATE_MANAGER")
			Return aReturn
		End Function

		''' <summary>
		''' Turns a manager's string code into its IS_ACTIVE flag. Any code not listed, including
		''' Nothing or an empty string, matches no case and returns False, the Boolean default. For
		''' example, "FILE_MANAGER" returns False and "LOG_MANAGER" returns True.
		''' </summary>
		Public Shared Function GetManagerStatus(ByVal sCodeTmp As String) As Boolean
			Dim bStatus As Boolean
			Select Case sCodeTmp
				Case "MY_PROFILE"
					bStatus = MY_PROFILE_IS_ACTIVE
				Case "SITE_MANAGER"
					bStatus = SITE_MANAGER_IS_ACTIVE
				Case "CONTENT_MANAGER"
					bStatus = CONTENT_MANAGER_IS_ACTIVE
				Case "SECURITY_MANAGER"
					bStatus = SECURITY_MANAGER_IS_ACTIVE
				Case "WORKFLOW_MANAGER"
					bStatus = WORKFLOW_MANAGER_IS_ACTIVE
				Case "FILE_MANAGER"
					bStatus = FILE_MANAGER_IS_ACTIVE
				Case "UTILITY_MANAGER"
					bStatus = UTILITY_MANAGER_IS_ACTIVE
				Case "TASK_MANAGER"
					bStatus = TASK_MANAGER_IS_ACTIVE
				Case "LOG_MANAGER"
					bStatus = LOG_MANAGER_IS_ACTIVE
				Case "MEMBERSHIP_MANAGER"
					bStatus = MEMBERSHIP_MANAGER_IS_ACTIVE
				Case "TEMPLATE_MANAGER"
					bStatus = TEMPLATE_MANAGER_IS_ACTIVE
				Case "PRODUCT_MANAGER"
					bStatus = PRODUCT_MANAGER_IS_ACTIVE
                Case "SINGLESOURCING_MANAGER"
                    bStatus = SINGLESOURCING_MANAGER_IS_ACTIVE
        '*******************
        '  06BC
        '*******************
                Case "PUBLISH_06BC"
                    ' This code has a flag but no numeric manager identifier among the constants
                    ' above, so only its string code reaches it.
                    bStatus = PUBLISH_06BC_IS_ACTIVE
        '*******************
        '  06BC :: END
        '*******************
            End Select
            Return bStatus
        End Function
#End Region

#Region "       Status: Default setting from App Setting "
        ''' <summary>
        ''' Returns a label only for the active and inactive codes. Every other code, such as "B"
        ''' for blocked, leaves sReturn unassigned and returns Nothing. Because APPROVE is also "A",
        ''' an approval code is labelled "Active".
        ''' </summary>
        Public Shared Function GetStatusString(ByVal sStatusTmp As String) As String
            Dim sReturn As String
            ' The case values are Object fields compared late-bound with the input string. A
            ' change to INACTIVE or ACTIVE therefore changes which inputs match here.
            Select Case sStatusTmp
                Case Site.INACTIVE
                    sReturn = "Inactive"
                Case Site.ACTIVE
                    sReturn = "Active"
            End Select
            Return sReturn
        End Function
#End Region

#Region "       Member : Required Field "
        ''' <summary>
        ''' These are the field codes that members may be required to supply. MRF_CODE_NAME is
        ''' defined but never added to the required list, so IsMemerRequiredField("name") returns
        ''' False.
        ''' </summary>
        Public Const MRF_CODE_NAME As String = "name"
        Public Const MRF_CODE_GENDER As String = "gender"
        Public Const MRF_CODE_EMAIL As String = "email"
        Public Const MRF_CODE_DOB As String = "dob"
        Public Const MRF_CODE_TELEPHONE As String = "telephone"
        Public Const MRF_CODE_OCCUPATION As String = "occupation"

        ''' <summary>
        ''' Stays Nothing until the property is first read. After that it holds the single shared
        ''' list.
        ''' </summary>
        Private Shared aMemerRequiredFieldCode As ArrayList
        ''' <summary>
        ''' Returns the same list instance on every call. A caller that adds or removes items
        ''' changes the result for everyone, including IsMemerRequiredField.
        ''' </summary>
        Public Shared ReadOnly Property MemerRequiredFieldCode() As ArrayList
            Get
                ' Locking on the type object makes sure two threads reading the property for the
                ' first time cannot each build and assign their own list. The lock is taken on
                ' every read, even after the list exists.
                SyncLock GetType(Site)
                    If aMemerRequiredFieldCode Is Nothing Then
                        aMemerRequiredFieldCode = New ArrayList()
                        aMemerRequiredFieldCode.Add(MRF_CODE_GENDER)
                        aMemerRequiredFieldCode.Add(MRF_CODE_EMAIL)
                        aMemerRequiredFieldCode.Add(MRF_CODE_DOB)
                        aMemerRequiredFieldCode.Add(MRF_CODE_TELEPHONE)
                        aMemerRequiredFieldCode.Add(MRF_CODE_OCCUPATION)
                    End If
                End SyncLock
                ' The reference is returned after the lock is released. That is enough for the
                ' null check, but it does not protect callers who change the list at the same
                ' time.
                Return aMemerRequiredFieldCode
            End Get
        End Property

        ''' <summary>
        ''' Scans the shared list in order and stops at the first exact match. For example, "email"
        ''' is the second entry, so the scan returns True after two comparisons. "name" is not in
        ''' the list, so the scan runs to the end and returns False.
        ''' </summary>
        Public Shared Function IsMemerRequiredField(ByVal sInCode As String) As Boolean
            Dim bReturn As Boolean = False
            Dim sCode As String
            ' Reading the property here triggers the lazy build if it has not happened yet. An
            ' empty or unknown code matches nothing and leaves bReturn False.
            For Each sCode In MemerRequiredFieldCode()
                If sCode = sInCode Then
                    bReturn = True
                    Exit For
                End If
            Next
            Return bReturn
        End Function
#End Region
    End Class
End Namespace
