' Shared constants for a certificate-issuing tool live here: two-character record keys, block
' codes, OIDs, provider names and revocation reasons. Two classes use them. AuthorityListBlock
' asks RegistData for authority serial numbers and reads each record's fields by these record
' keys. It keeps only records that are not revoked and are inside their validity period, and
' publishes them as parallel arrays that share one index. KeyinCheck is independent of the rest
' and checks typed-in text against fixed regular expressions.
Option Explicit On 

Friend Module CommonDefines

	''' <summary>
	''' All four error codes have the value 1, so a result compared against any one of them matches
	''' all four.
	''' </summary>
	Public Const ErrorCodePelrelixInit As Integer = 1
	Public Const ErrorCodePelrelixXml As Integer = 1
	Public Const ErrorCodePelrelixTimeout As Integer = 1
	Public Const ErrorCodePelrelixCreate As Integer = 1
	' CRL update cycle
	Public Const CrlCycleMonthly As String = "Monthly"
	Public Const CrlCycleQuarter As String = "Quarter"
	Public Const CrlCycleHalf As String = "Half"
	Public Const CrlCycleYear4 As String = "Year4"
	Public Const CrlCycleYear10 As String = "Year10"
	' File status
	Public Const StatusFileUnknown As Integer = -1
	Public Const StatusFileReady As Integer = 0
	Public Const StatusFileNotReady As Integer = 12
	Public Const StatusFileNotDirectory As Integer = 8
	Public Const StatusFileNotFound As Integer = 4

	' Subject BLカラムを予約
	Public Const BlockCommon As String = "00"
	Public Const BlockCA As String = "CA"
	Public Const BlockRoot As String = "RT"
	Public Const BlockMiddle As String = "MD"
	Public Const BlockUser As String = "US"
	Public Const BlockServer As String = "SS"
	Public Const BlockEndentity As String = "EE"
	Public Const BlockCRL As String = "CR"
	Public Const BlockUnknow As String = "uk"

	' Subject NAMEカラムを予約
	Public Const RecordCommon As String = "ed"

	''' <summary>
	''' Every record key is exactly two characters. It is passed as the second argument of
	''' RGdata.GetString or RGdata.GetLong to pick one field of a record.
	''' </summary>
	Public Const RecordVersion As String = "vs"
	Public Const RecordSirinumber As String = "sn"
	Public Const RecordSignalgo As String = "sg"
	Public Const RecordIssuer As String = "is"
	Public Const RecordNotbefore As String = "nb"
	Public Const RecordNotafter As String = "na"
	Public Const RecordTimezone As String = "nt"

	''' <summary>
	''' Single-letter names are padded with an underscore so they still fill two characters.
	''' </summary>
	Public Const RecordContry As String = "C_"
	Public Const RecordStateprov As String = "S_"
	Public Const RecordLocality As String = "L_"
	Public Const RecordOrganiz As String = "O_"
	Public Const RecordOrganizUnit As String = "OU"
	Public Const RecordComname As String = "CN"
	Public Const RecordEmail As String = "EM"
	Public Const RecordPostal As String = "PO"
	Public Const RecordStreet As String = "ST"
	Public Const RecordJIContry As String = "JC"
	Public Const RecordJIStateprov As String = "JS"
	Public Const RecordJILocality As String = "JA"
	Public Const RecordJINumber As String = "JN"
	Public Const RecordSubject As String = "SB"

	Public Const RecordPubkeyInfo As String = "pi"
	Public Const RecordCSRname As String = "cn"
	Public Const RecordCSRsubject As String = "cs"
	Public Const RecordCSRpubkey As String = "ck"

	''' <summary>
	''' Each "_C" variant uses the same first character as its partner, with "-" as the second
	''' character.
	''' </summary>
	Public Const RecordSubkeyId As String = "sk"
	Public Const RecordSubkeyId_C As String = "s-"
	Public Const RecordAuthkeyId As String = "ak"
	Public Const RecordAuthkeyId_C As String = "a-"
	Public Const RecordKeyusage As String = "ku"
	Public Const RecordKeyusage_C As String = "k-"
	Public Const RecordBccae As String = "be"
	Public Const RecordBcpath As String = "bp"
	Public Const RecordBconstra As String = "bc"
	Public Const RecordBconstra_C As String = "b-"
	Public Const RecordCpOID As String = "co"
	Public Const RecordCpText As String = "ct"
	Public Const RecordCpUri As String = "cu"
	Public Const RecordCpInfo As String = "ci"
	Public Const RecordCpolice As String = "cp"
	Public Const RecordCpolice_C As String = "c-"
	Public Const RecordCRLdpUrl As String = "lu"
	Public Const RecordCRLdp As String = "lp"
	Public Const RecordCRLdp_C As String = "l-"
	Public Const RecordAinfoOCSP As String = "Ao"
	Public Const RecordAinfoCA As String = "Ac"
	Public Const RecordAinfoAcc As String = "Aa"
	Public Const RecordAinfoAcc_C As String = "A-"

	Public Const RecordOrgdata As String = "od"
	Public Const RecordExtension As String = "ex"
	Public Const RecordBasic As String = "bs"

	Public Const RecordCertificate As String = "CE"
	Public Const RecordWithSn As String = "wn"
	Public Const RecordWithCer As String = "wc"

	' Public Key
	Public Const RecordCSPname As String = "Pn"
	Public Const RecordCSPtype As String = "Pt"
	Public Const RecordKeysize As String = "Ks"
	Public Const RecordModulus As String = "Kn"
	Public Const RecordExponent As String = "Ke"
	Public Const RecordD As String = "Kd"
	Public Const RecordP As String = "Kp"
	Public Const RecordQ As String = "Kq"
	Public Const RecordDP As String = "K1"
	Public Const RecordDQ As String = "K2"
	Public Const RecordInverseQ As String = "Ki"

	Public Const RecordPrivatekey As String = "PV"
	Public Const RecordPublickey As String = "PU"

	Public Const RecordOutfile As String = "Of"
	Public Const RecordOutPW As String = "Op"
	Public Const RecordOutExt As String = "Oe"
	Public Const RecordOutSSL As String = "Os"

	''' <summary>
	''' RecordRSAproviderType has the same value "RT" as BlockRoot.
	''' </summary>
	Public Const RecordRSAproviderType As String = "RT"
	Public Const RecordRSAprovider As String = "RP"
	Public Const RecordRSAparams As String = "RM"

	' CRL v2
	Public Const RecordReasonCode As String = "rc"
	Public Const RecordRevocate As String = "rd"
	Public Const RecordRevoZone As String = "rz"
	Public Const RecordThisUpdate As String = "rt"
	Public Const RecordThisZone As String = "ru"
	Public Const RecordNextUpdate As String = "rn"
	Public Const RecordNextZone As String = "rm"

	Public Const RecordCRL As String = "CR"

	''' <summary>
	''' K9cocCert is True and K9cocCRL is False, so one Boolean can choose between certificate and
	''' CRL handling.
	''' </summary>
	Public Const K9cocCert As Boolean = True
	Public Const K9cocCRL As Boolean = False

	' Mode
	Public Const K9actIssue As String = "issue"
	Public Const K9actImport As String = "import"

	' Version
	Public Const K9certVer As String = "v3"

	' Algorithm
	Public Const K9sha1 As String = "SHA-1"
	Public Const K9sha2 As String = "SHA-256"
	' Crypto API
	Public Const K9sha1API As String = "sha1RSA"
	Public Const K9sha2API As String = "sha256RSA"

	Public Const K9hash1 As String = "SHA-1"
	Public Const K9hash2 As String = "SHA-256"
	' CSP Name
	Public Const K9cspJpk As String = "JPKI Crypto Service Provider"
	Public Const K9cspDef As String = "Microsoft Base Cryptographic Provider v1.0"
	Public Const K9cspAes As String = "Microsoft Enhanced RSA and AES Cryptographic Provider"				' SHA-1/SHA-256
	Public Const K9cspAXP As String = "Microsoft Enhanced RSA and AES Cryptographic Provider (Prototype)"	' SHA-1/SHA-256
	' CSP Type
	Public Const K9cspJpkType As String = "PROV_RSA_FULL"
	Public Const K9cspDefType As String = "PROV_RSA_FULL"
	Public Const K9cspAesType As String = "PROV_RSA_AES"
	Public Const K9cspAXPType As String = "PROV_RSA_AES"

	' Policy OID
	Public Const K9anyP As String = "anyPolicy"

	' Extention format
	Public Const K9extP12 As String = "p12"
	Public Const K9extPFX As String = "pfx"
	Public Const K9extCER As String = "cer"
	Public Const K9extKEY As String = "key"

	' SSL Type
	Public Const K9sslNone As Integer = 0
	Public Const K9sslApache As Integer = 1
	Public Const K9sslIIS7 As Integer = 7

	Public Const MessageDilayTime As Integer = 1000

	''' <summary>
	''' There are two PEM armor pairs because a request can be wrapped either with or without the
	''' word "NEW".
	''' </summary>
	Public Const CSRheader As String = "-----BEGIN CERTIFICATE REQUEST-----"
	Public Const CSRtailer As String = "-----END CERTIFICATE REQUEST-----"
	Public Const CSRheader2 As String = "-----BEGIN NEW CERTIFICATE REQUEST-----"
	Public Const CSRtailer2 As String = "-----END NEW CERTIFICATE REQUEST-----"

	' OID
	Public Const OIDsha1 As String = "1.2.840.113549.1.1.5"
	Public Const OIDsha2 As String = "1.2.840.113549.1.1.11"

	Public Const OIDcountryName As String = "2.5.4.6"
	Public Const OIDstateOrProvinceName As String = "2.5.4.8"
	Public Const OIDlocalityName As String = "2.5.4.7"
	Public Const OIDorganizationName As String = "2.5.4.10"
	Public Const OIDorganizationUnitName As String = "2.5.4.11"
	Public Const OIDcommonName As String = "2.5.4.3"
	Public Const OIDemail As String = "1.2.840.113549.1.9.1"
	Public Const OIDpostalCode As String = "2.5.4.17"
	Public Const OIDstreetAddress As String = "2.5.4.9"

	''' <summary>
	''' The 1.3.6.1.4.1.311.60.2.1.x OIDs are the jurisdiction-of-incorporation subject attributes;
	''' OIDJOInumber reuses the standard serialNumber attribute OID 2.5.4.5.
	''' </summary>
	Public Const OIDJOIcountryName As String = "1.3.6.1.4.1.311.60.2.1.3"
	Public Const OIDJOIstateOrProvinceName As String = "1.3.6.1.4.1.311.60.2.1.2"
	Public Const OIDJOIlocalityName As String = "1.3.6.1.4.1.311.60.2.1.1"
	Public Const OIDJOInumber As String = "2.5.4.5"

	Public Const OIDaliasName As String = "2.5.4.1"

	''' <summary>
	''' The 2.5.29.x values are X.509 extension OIDs, and the 1.3.6.1.5.5.7 values are the policy
	''' qualifier and authority info access OIDs.
	''' </summary>
	Public Const OIDbasicCnst As String = "2.5.29.19"

	Public Const OIDpolices As String = "2.5.29.32"
	Public Const OIDpoliceUri As String = "1.3.6.1.5.5.7.2.1"
	Public Const OIDpoliceMsg As String = "1.3.6.1.5.5.7.2.2"
	Public Const OIDpoliceAny As String = "2.5.29.32.0"
	Public Const OIDcrlPoint As String = "2.5.29.31"
	Public Const OIDauthInfo As String = "1.3.6.1.5.5.7.1.1"
	Public Const OIDaiaOcsp As String = "1.3.6.1.5.5.7.48.1"
	Public Const OIDaiaIsuue As String = "1.3.6.1.5.5.7.48.2"

	Public Const OIDsubKeyID As String = "2.5.29.14"
	Public Const OIDathKeyID As String = "2.5.29.35"
	Public Const OIDkeyUsage As String = "2.5.29.15"

	Public Const OIDsubAltNm As String = "2.5.29.17"
	Public Const OIDisuAltNm As String = "2.5.29.18"

	''' <summary>
	''' This is an absolute path written with forward slashes; Windows file APIs accept them as
	''' separators.
	''' </summary>
	Public Const JPKIcheckFile As String = "C:/Program Files/Common Files/e-gov_app/load_path/default.dat"

	' TimeZone
	Public Const TimeZoneJST As String = "JST"
	Public Const TimeZoneGMT As String = "GMT"
	Public Const TimeZoneUTC As String = "UTC"

	' 失効理由
	Public Const ReasonCode1 As String = "keyCompromise"
	Public Const ReasonCode2 As String = "caCompromise"
	Public Const ReasonCode3 As String = "affiliationChanged"
	Public Const ReasonCode4 As String = "superseded"
	Public Const ReasonCode5 As String = "cessationOfOperation"
	Public Const ReasonCode6 As String = "certificateHold"
	Public Const ReasonCode7 As String = "removeFromCRL"
	Public Const ReasonCode8 As String = "privilegeWithdrawn"
	Public Const ReasonCode9 As String = "aaCompromise"

	Public Const ReasonMsg1 As String = "所有者・サーバーの秘密鍵が紛失・盗難などにより信頼性が失墜したため"
	Public Const ReasonMsg2 As String = "認証局の秘密鍵が紛失・盗難などにより信頼性が失墜したため"
	Public Const ReasonMsg3 As String = "所有者・サーバーの内容（部署・名前など）に変更があったため"
	Public Const ReasonMsg4 As String = "内容の変更をともなわない証明書の交換"
	Public Const ReasonMsg5 As String = "所有者の退職・サービスの終了などにより証明書が不要となった"
	Public Const ReasonMsg6 As String = "その他"
	Public Const ReasonMsg7 As String = "その他"
	Public Const ReasonMsg8 As String = "その他"
	Public Const ReasonMsg9 As String = "その他"


End Module

''' <summary>
''' Every array property is filled at the same index for one authority record, so element k of any
''' array belongs to SerialNumber(k). Length gives how many elements are valid.
''' </summary>
Public Class AuthorityListBlock

	Public Property Length As Integer

	Public Property SerialNumber() As Long()
	Public Property SignatureAlgorithm() As String()
	Public Property NotBefore() As Date()
	Public Property NotAfter() As Date()

	Public Property Country() As String()
	Public Property StateOrProvince() As String()
	Public Property Locality() As String()
	Public Property Organization() As String()
	Public Property OrganizationUnit() As String()
	Public Property CommonName() As String()
	Public Property PathLen() As Integer()

	Public Property ProviderName() As String()
	Public Property Keysize() As Integer()

	Public Property CertificatePolicies() As String()
	Public Property PolicyOID() As String()
	Public Property CRLDistributionPoints() As String()
	Public Property AuthorityInfoAccess() As String()

	''' <summary>
	''' Only Length is set here; the array properties stay Nothing until a fill call keeps at least
	''' one record, so callers must check Length before indexing.
	''' </summary>
	Public Sub New()
		Length = 0
	End Sub

	''' <summary>
	''' Walks every authority serial from RGdata and keeps a record only when its reason code is 0
	''' and now lies strictly between NotBefore and NotAfter. The kept records are copied into the
	''' array properties.
	''' </summary>
	Public Sub GetArray(ByVal RGdata As RegistData)
		Dim i As Integer = 0

		' Each array starts with one seed element, so ReDim Preserve to index 0 keeps size 1 and
		' the first kept record overwrites the seed.
		Dim dsn() As Long = {0}
		Dim tsn() As String = {""}
		Dim nba() As Date = {Date.Now}
		Dim nab() As Date = {Date.Now}
		Dim sbc() As String = {""}
		Dim sbs() As String = {""}
		Dim subsp() As String = {""}
		Dim subo() As String = {""}
		Dim subou() As String = {""}
		Dim subcn() As String = {""}
		Dim ext1() As Integer = {0}
		Dim algo() As String = {""}
		Dim bsiz() As Integer = {0}
		Dim cpols() As String = {""}
		Dim polis() As String = {""}
		Dim clpus() As String = {""}
		Dim acinf() As String = {""}

		'---------------------------------------------------------------
		Dim szAuthLists() As Long

		' Each returned Long is a record key, used as the first argument of every
		' GetString/GetLong call below.
		szAuthLists = RGdata.GetAuthorityList()

		' When the list is Nothing the loop is skipped, i stays 0 and the properties keep their
		' earlier values.
		If Not szAuthLists Is Nothing Then
			Dim iad As Integer
			Dim yymmdd As Date
			Dim ymmddd As Date
			Dim reasonCode As Integer
			Dim cspsname As String
			Dim reason As String
			For iad = 0 To szAuthLists.Length - 1
				' A nonzero reason code sends the record to the debug-output branch, and it is not
				' copied.
				reasonCode = CInt(RGdata.GetLong(szAuthLists(iad), RecordReasonCode))
				' Date.Parse uses the current culture and throws FormatException when the stored
				' text is not a date, which stops the whole fill.
				yymmdd = Date.Parse(RGdata.GetString(szAuthLists(iad), RecordNotbefore))
				ymmddd = Date.Parse(RGdata.GetString(szAuthLists(iad), RecordNotafter))
				If reasonCode = 0 Then
					' Both bounds are strict. For example, NotBefore 2020-01-01 and NotAfter
					' 2030-01-01 keep the record at any moment between them, but drop it at
					' exactly either instant.
					If yymmdd < Date.Now And Date.Now < ymmddd Then
						cspsname = RGdata.GetString(szAuthLists(iad), RecordOrganiz)
						' Every array is grown to i+1 elements together, so all arrays keep the
						' same length.
						ReDim Preserve dsn(i)
						ReDim Preserve tsn(i)
						ReDim Preserve nba(i)
						ReDim Preserve nab(i)
						ReDim Preserve sbc(i)
						ReDim Preserve sbs(i)
						ReDim Preserve subsp(i)
						ReDim Preserve subo(i)
						ReDim Preserve subou(i)
						ReDim Preserve subcn(i)
						ReDim Preserve ext1(i)
						ReDim Preserve algo(i)
						ReDim Preserve bsiz(i)
						ReDim Preserve cpols(i)
						ReDim Preserve polis(i)
						ReDim Preserve clpus(i)
						ReDim Preserve acinf(i)
						dsn(i) = szAuthLists(iad)
						tsn(i) = RGdata.GetString(szAuthLists(iad), RecordSignalgo)
						nba(i) = yymmdd
						nab(i) = ymmddd
						sbc(i) = RGdata.GetString(szAuthLists(iad), RecordContry)
						sbs(i) = RGdata.GetString(szAuthLists(iad), RecordStateprov)
						subsp(i) = RGdata.GetString(szAuthLists(iad), RecordLocality)
						subo(i) = RGdata.GetString(szAuthLists(iad), RecordOrganiz)
						subou(i) = RGdata.GetString(szAuthLists(iad), RecordOrganizUnit)
						subcn(i) = RGdata.GetString(szAuthLists(iad), RecordComname)
						' GetLong returns a Long; CInt throws OverflowException if the stored path
						' length or key size is outside the Integer range.
						ext1(i) = CInt(RGdata.GetLong(szAuthLists(iad), RecordBcpath))
						algo(i) = RGdata.GetString(szAuthLists(iad), RecordCSPname)
						bsiz(i) = CInt(RGdata.GetLong(szAuthLists(iad), RecordKeysize))
						cpols(i) = RGdata.GetString(szAuthLists(iad), RecordCpUri)
						polis(i) = RGdata.GetString(szAuthLists(iad), RecordCpOID)
						clpus(i) = RGdata.GetString(szAuthLists(iad), RecordCRLdpUrl)
						acinf(i) = RGdata.GetString(szAuthLists(iad), RecordAinfoCA)
						' i counts kept records only, so the arrays stay packed even when records
						' in between are skipped.
						i = i + 1
					Else
						reason = "debug 有効期限 " & _
							"[" & yymmdd.ToString() & "] " & _
							"[" & ymmddd.ToString() & "]"
						Debug.WriteLine(reason)
					End If
				Else
					Debug.WriteLine("debug 失効理由 [" & reasonCode.ToString() & "]")
				End If
			Next
		End If
		' The properties are replaced only when something was kept. If a first call kept 3 records
		' and a later call kept none, Length stays 3 and the old arrays remain.
		If i > 0 Then
			' Array.Clone returns a shallow copy typed as Object. The assignment relies on
			' implicit narrowing, which Option Strict Off allows.
			SerialNumber = dsn.Clone()
			SignatureAlgorithm = tsn.Clone()
			NotBefore = nba.Clone()
			NotAfter = nab.Clone()
			Country = sbc.Clone()
			StateOrProvince = sbs.Clone()
			Locality = subsp.Clone()
			Organization = subo.Clone()
			OrganizationUnit = subou.Clone()
			CommonName = subcn.Clone()
			PathLen = ext1.Clone()
			ProviderName = algo.Clone()
			Keysize = bsiz.Clone()
			CertificatePolicies = cpols.Clone()
			PolicyOID = polis.Clone()
			CRLDistributionPoints = clpus.Clone()
			AuthorityInfoAccess = acinf.Clone()
			Length = i
		End If

		'---------------------------------------------------------------

		szAuthLists = Nothing
		dsn = Nothing
		tsn = Nothing
		nba = Nothing
		nab = Nothing
		sbc = Nothing
		sbs = Nothing
		subsp = Nothing
		subo = Nothing
		subou = Nothing
		subcn = Nothing
		ext1 = Nothing
		algo = Nothing
		bsiz = Nothing
		cpols = Nothing
		polis = Nothing
		clpus = Nothing
		acinf = Nothing
	End Sub
	''' <summary>
	''' Applies the same revocation and validity filter as GetArray, plus one more rule: the path
	''' length must be nonzero. So bp = 0 drops a record, while bp = -1 or bp = 2 keeps it.
	''' </summary>
	Public Sub GetArrayMiddle(ByVal RGdata As RegistData)
		Dim i As Integer = 0

		Dim dsn() As Long = {0}
		Dim tsn() As String = {""}
		Dim nba() As Date = {Date.Now}
		Dim nab() As Date = {Date.Now}
		Dim sbc() As String = {""}
		Dim sbs() As String = {""}
		Dim subsp() As String = {""}
		Dim subo() As String = {""}
		Dim subou() As String = {""}
		Dim subcn() As String = {""}
		Dim ext1() As Integer = {0}
		Dim algo() As String = {""}
		Dim bsiz() As Integer = {0}
		Dim cpols() As String = {""}
		Dim polis() As String = {""}
		Dim clpus() As String = {""}
		Dim acinf() As String = {""}

		'---------------------------------------------------------------
		Dim szAuthLists() As Long

		' The list must not be Nothing, because its Length is read directly in the For bound
		' below.
		szAuthLists = RGdata.GetAuthorityList()

		Dim iad As Integer
		Dim yymmdd As Date
		Dim ymmddd As Date
		Dim reasonCode As Integer
		Dim cpath As Integer
		Dim cspsname As String
		Dim reason As String
		For iad = 0 To szAuthLists.Length - 1
			reasonCode = CInt(RGdata.GetLong(szAuthLists(iad), RecordReasonCode))
			yymmdd = Date.Parse(RGdata.GetString(szAuthLists(iad), RecordNotbefore))
			ymmddd = Date.Parse(RGdata.GetString(szAuthLists(iad), RecordNotafter))
			' The path length is read before filtering so it can decide inclusion; the same value
			' is read again into ext1 when the record is kept.
			cpath = CInt(RGdata.GetLong(szAuthLists(iad), RecordBcpath))
			If reasonCode = 0 Then
				If yymmdd < Date.Now And Date.Now < ymmddd Then
					' This test is the same as cpath <> 0.
					If cpath < 0 Or cpath > 0 Then
						cspsname = RGdata.GetString(szAuthLists(iad), RecordOrganiz)
						ReDim Preserve dsn(i)
						ReDim Preserve tsn(i)
						ReDim Preserve nba(i)
						ReDim Preserve nab(i)
						ReDim Preserve sbc(i)
						ReDim Preserve sbs(i)
						ReDim Preserve subsp(i)
						ReDim Preserve subo(i)
						ReDim Preserve subou(i)
						ReDim Preserve subcn(i)
						ReDim Preserve ext1(i)
						ReDim Preserve algo(i)
						ReDim Preserve bsiz(i)
						ReDim Preserve cpols(i)
						ReDim Preserve polis(i)
						ReDim Preserve clpus(i)
						ReDim Preserve acinf(i)
						dsn(i) = szAuthLists(iad)
						tsn(i) = RGdata.GetString(szAuthLists(iad), RecordSignalgo)
						nba(i) = yymmdd
						nab(i) = ymmddd
						sbc(i) = RGdata.GetString(szAuthLists(iad), RecordContry)
						sbs(i) = RGdata.GetString(szAuthLists(iad), RecordStateprov)
						subsp(i) = RGdata.GetString(szAuthLists(iad), RecordLocality)
						subo(i) = RGdata.GetString(szAuthLists(iad), RecordOrganiz)
						subou(i) = RGdata.GetString(szAuthLists(iad), RecordOrganizUnit)
						subcn(i) = RGdata.GetString(szAuthLists(iad), RecordComname)
						ext1(i) = CInt(RGdata.GetLong(szAuthLists(iad), RecordBcpath))
						algo(i) = RGdata.GetString(szAuthLists(iad), RecordCSPname)
						bsiz(i) = CInt(RGdata.GetLong(szAuthLists(iad), RecordKeysize))
						cpols(i) = RGdata.GetString(szAuthLists(iad), RecordCpUri)
						polis(i) = RGdata.GetString(szAuthLists(iad), RecordCpOID)
						clpus(i) = RGdata.GetString(szAuthLists(iad), RecordCRLdpUrl)
						acinf(i) = RGdata.GetString(szAuthLists(iad), RecordAinfoCA)
						i = i + 1
					End If
				Else
					reason = "debug 有効期限 " & _
						"[" & yymmdd.ToString() & "] " & _
						"[" & ymmddd.ToString() & "]"
					Debug.WriteLine(reason)
				End If
			Else
				Debug.WriteLine("debug 失効理由 [" & reasonCode.ToString() & "]")
			End If
		Next
		' As in GetArray, earlier property values survive a call that keeps no records.
		If i > 0 Then
			SerialNumber = dsn.Clone()
			SignatureAlgorithm = tsn.Clone()
			NotBefore = nba.Clone()
			NotAfter = nab.Clone()
			Country = sbc.Clone()
			StateOrProvince = sbs.Clone()
			Locality = subsp.Clone()
			Organization = subo.Clone()
			OrganizationUnit = subou.Clone()
			CommonName = subcn.Clone()
			PathLen = ext1.Clone()
			ProviderName = algo.Clone()
			Keysize = bsiz.Clone()
			CertificatePolicies = cpols.Clone()
			PolicyOID = polis.Clone()
			CRLDistributionPoints = clpus.Clone()
			AuthorityInfoAccess = acinf.Clone()
			Length = i
		End If

		'---------------------------------------------------------------

		szAuthLists = Nothing
		dsn = Nothing
		tsn = Nothing
		nba = Nothing
		nab = Nothing
		sbc = Nothing
		sbs = Nothing
		subsp = Nothing
		subo = Nothing
		subou = Nothing
		subcn = Nothing
		ext1 = Nothing
		algo = Nothing
		bsiz = Nothing
		cpols = Nothing
		polis = Nothing
		clpus = Nothing
		acinf = Nothing
	End Sub

End Class

''' <summary>
''' Every check returns False for Nothing or empty text before any pattern is tried.
''' </summary>
Public Class KeyinCheck

	''' <summary>
	''' The local part and domain accept letters, digits and a few symbols, and the final label must
	''' be 2 to 4 letters in any case. A five-letter final label fails.
	''' </summary>
	Public Function Check4Email(ByVal KeyinText As String) As Boolean

		Dim Result As Boolean = False

		If Not String.IsNullOrEmpty(KeyinText) Then
			If System.Text.RegularExpressions.Regex.IsMatch(
				KeyinText,
				"^[A-Z0-9._%+-]+@[A-Z0-9.-]+\.[A-Z]{2,4}$",
				System.Text.RegularExpressions.RegexOptions.IgnoreCase) Then
				Result = True
			End If
		End If

		Return Result

	End Function

	''' <summary>
	''' Only letters, digits and . _ % + - are allowed. For example, "abc-1" passes and "a b" fails
	''' because of the space. The * would accept an empty string, but empty input was already
	''' rejected above.
	''' </summary>
	Public Function Check4Password(ByVal KeyinText As String) As Boolean

		Dim Result As Boolean = False

		If Not String.IsNullOrEmpty(KeyinText) Then
			If System.Text.RegularExpressions.Regex.IsMatch(
				KeyinText,
				"^[A-Z0-9._%+-]*$",
				System.Text.RegularExpressions.RegexOptions.IgnoreCase) Then
				Result = True
			End If
		End If

		Return Result

	End Function

	''' <summary>
	''' Accepts digits and dots only, and the text must not end with a dot. For example, "1.2.3"
	''' passes, while "1.2." and "." fail.
	''' </summary>
	Public Function Check4oid(ByVal KeyinText As String) As Boolean

		Dim Result As Boolean = False

		If Not String.IsNullOrEmpty(KeyinText) Then
			If System.Text.RegularExpressions.Regex.IsMatch(
				KeyinText,
				"^[0-9.]*$",
				System.Text.RegularExpressions.RegexOptions.IgnoreCase) Then
				' The text is known to be non-empty here, so lastpos is at least 0 and Substring
				' returns the last character.
				Dim lastpos As Integer = KeyinText.Length - 1
				If KeyinText.Substring(lastpos) <> "." Then
					Result = True
				End If
			End If
		End If

		Return Result

	End Function

End Class
