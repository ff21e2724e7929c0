' Collects the settings for one certificate in public properties, turns them into an XML issue
' request, and hands that request to an external command-line tool that does the issuing. A caller
' creates the object, sets the properties it needs over the constructor's neutral defaults, then
' calls sendCommand. sendCommand writes the request to a fixed file in the tool directory, starts
' the tool with that file's path, waits for it, and returns 0 on success or a nonzero code. The
' request file name never varies, so instances sharing one tool directory write to the same file.
Imports System.IO
Imports System.Security

''' <summary>
''' Properties are read only while sendCommand builds the request, so a change made after the call
''' has no effect on the request already sent.
''' </summary>
Public Class pelrelixCertIssue

    ' -------------------- public property

    Public Property PelrelixExecDirectory As String

    Public Property PelrelixExecName As String

    Public Property SerialNumber As Long

    Public Property SignatureAlgorithm As String

    ''' <summary>
    ''' Issuer 0 gives a self-signed request (issuer "mySelf"); any other value is written as its
    ''' number.
    ''' </summary>
    Public Property Issuer As Long

    ''' <summary>
    ''' NotBefore and NotAfter become text through Visual Basic's default Date-to-String conversion,
    ''' so their format follows that conversion and the current culture; left at Nothing they become
    ''' the earliest Date value.
    ''' </summary>
    Public Property NotBefore As Date

    Public Property NotAfter As Date

    ''' <summary>
    ''' Country, Organization and CommonName are always written, even when empty; the other subject
    ''' fields are written only when non-empty.
    ''' </summary>
    Public Property Country As String
    Public Property StateOrProvince As String
    Public Property Locality As String
    Public Property Organization As String
    Public Property OrganizationUnit1 As String
    Public Property OrganizationUnit2 As String
    Public Property OrganizationUnit3 As String
    Public Property CommonName As String
    Public Property Email As String
    Public Property Postal As String
    Public Property Street As String

    ''' <summary>
    ''' Each jurisdiction field becomes its own element, after commonName, only when non-empty.
    ''' </summary>
    Public Property JIcountry As String
    Public Property JIstateOrProvince As String
    Public Property JIlocality As String
    Public Property JInumber As String

    ''' <summary>
    ''' True requests a CA with a fixed set of key usages; False requests an end entity with no
    ''' keyUsage element.
    ''' </summary>
    Public Property BasicConst As Boolean

    ''' <summary>
    ''' Read only when BasicConst is True; any negative value, such as the default -1, omits
    ''' pathLenConstraint, while 0 or more is written as is.
    ''' </summary>
    Public Property PathLen As Integer

    ''' <summary>
    ''' Written only when PolicyURI is non-empty; setting PolicyOID alone produces no policy
    ''' element.
    ''' </summary>
    Public Property PolicyOID As String

    Public Property PolicyURI As String

    Public Property CrlDistribution As String

    Public Property AuthInfo As String

    ''' <summary>
    ''' The request gets the file name and its upper-cased extension as separate values, and the
    ''' full path as well.
    ''' </summary>
    Public Property ImageFilename As String

    ''' <summary>
    ''' Each nonzero value is listed as a serial number under withCertificate; 0 means the slot is
    ''' unused.
    ''' </summary>
    Public Property withCert1 As Long
    Public Property withCert2 As Long
    Public Property withCert3 As Long

    Public Property ProviderType As String

    ''' <summary>
    ''' Chooses between creating a new key, for three exact provider names, and applying a key from
    ''' the named provider; ignored when CsrFilename is set.
    ''' </summary>
    Public Property ProviderName As String

    ''' <summary>
    ''' Written only when a new key is created.
    ''' </summary>
    Public Property Keysize As Integer

    Public Property CertFilename As String

    Public Property CertExtend As String

    Public Property CertPassword As String

    ''' <summary>
    ''' 1 and 7 select output variants; any other value gives a plain output element.
    ''' </summary>
    Public Property SSLrequire As Integer

    ''' <summary>
    ''' When set, the request names this CSR file and contains no key block.
    ''' </summary>
    Public Property CsrFilename As String

    ' -------------------- public function

    Public Sub New()
        ' The trailing slash matters because the tool path and the request path are later built by
        ' plain concatenation onto this directory.
        PelrelixExecDirectory = Application.StartupPath + "/bin/"
        PelrelixExecName = "pelrelix.exe"

        SerialNumber = 0
        SignatureAlgorithm = Nothing

        Issuer = 0

        NotBefore = Nothing
        NotAfter = Nothing

        Country = Nothing
        StateOrProvince = Nothing
        Locality = Nothing
        Organization = Nothing
        OrganizationUnit1 = Nothing
        OrganizationUnit2 = Nothing
        OrganizationUnit3 = Nothing
        CommonName = Nothing
        Email = Nothing
        Postal = Nothing
        Street = Nothing

        JIcountry = Nothing
        JIstateOrProvince = Nothing
        JIlocality = Nothing
        JInumber = Nothing

        BasicConst = False
        ' -1 is the "no path length" default that sendCommand tests with PathLen >= 0.
        PathLen = -1

        PolicyOID = Nothing
        PolicyURI = Nothing

        CrlDistribution = Nothing

        AuthInfo = Nothing

        ImageFilename = Nothing

        withCert1 = 0
        withCert2 = 0
        withCert3 = 0

        ProviderType = Nothing
        ProviderName = Nothing
        Keysize = 0

        CertFilename = Nothing
        CertExtend = Nothing
        CertPassword = Nothing

        SSLrequire = 0

        CsrFilename = Nothing
    End Sub

    ''' <summary>
    ''' Builds the request line by line in XmlData, so element order in the file is exactly the
    ''' order of the Add calls below. Returns 0 when the tool exits with 0, the tool's own exit code
    ''' when it exits otherwise, and 1 when the file cannot be written, the tool cannot be started
    ''' or waited on, or it runs past the timeout; a tool exit code of 1 therefore returns the same
    ''' value as a local failure.
    ''' </summary>
    Public Function sendCommand() As Integer

        ' Starts at 0; the tool runs only if writing the file leaves it at 0.
        Dim rc As Integer

#Region "Variable"
        Dim XmlPath As String
        Dim XmlData As New System.Collections.ArrayList

#End Region


        ' A later call overwrites whatever file an earlier failed call left here.
        XmlPath = PelrelixExecDirectory + "pelrelix_CreateCert.xml"
        XmlData.Add("<?xml version=""1.0"" encoding=""UTF-8""?>")


        XmlData.Add("<beginCertificate action=""issue"">")
        XmlData.Add("  <certificate>")
        XmlData.Add("    <version>v3</version>")
        ' Text values are escaped, so text containing "&" or "<" keeps the request well formed.
        XmlData.Add("    <serialNumber>" + SerialNumber.ToString() + "</serialNumber>")
        XmlData.Add("    <signatureAlgorithm>" + SignatureAlgorithm + "</signatureAlgorithm>")
        If Issuer = 0 Then
            XmlData.Add("    <issuer>mySelf</issuer>")
        Else
            XmlData.Add("    <issuer>" + Issuer.ToString() + "</issuer>")
        End If
        ' The block declares JST, but the dates are written as given, with no time zone conversion
        ' in this code.
        XmlData.Add("    <validity timezone=""JST"">")
        XmlData.Add("      <notBefore>" & NotBefore & "</notBefore>")
        XmlData.Add("      <notAfter>" & NotAfter & "</notAfter>")
        XmlData.Add("    </validity>")
        XmlData.Add("    <subject>")
        XmlData.Add("      <countryName>" + Country + "</countryName>")
        If String.IsNullOrEmpty(StateOrProvince) = False Then
            XmlData.Add("      <stateOrProvinceName>" + SecurityElement.Escape(StateOrProvince) + "</stateOrProvinceName>")
        End If
        If String.IsNullOrEmpty(Locality) = False Then
            XmlData.Add("      <localityName>" + SecurityElement.Escape(Locality) + "</localityName>")
        End If
        XmlData.Add("      <organizationName>" + SecurityElement.Escape(Organization) + "</organizationName>")
        If String.IsNullOrEmpty(OrganizationUnit1) = False Then
            XmlData.Add("      <organizationUnitName>" + SecurityElement.Escape(OrganizationUnit1) + "</organizationUnitName>")
        End If
        If String.IsNullOrEmpty(OrganizationUnit2) = False Then
            XmlData.Add("      <organizationUnitName>" + SecurityElement.Escape(OrganizationUnit2) + "</organizationUnitName>")
        End If
        If String.IsNullOrEmpty(OrganizationUnit3) = False Then
            XmlData.Add("      <organizationUnitName>" + SecurityElement.Escape(OrganizationUnit3) + "</organizationUnitName>")
        End If
        If String.IsNullOrEmpty(Email) = False Then
            XmlData.Add("      <eMail>" + SecurityElement.Escape(Email) + "</eMail>")
        End If
        If String.IsNullOrEmpty(Postal) = False Then
            XmlData.Add("      <postalCode>" + SecurityElement.Escape(Postal) + "</postalCode>")
        End If
        If String.IsNullOrEmpty(Street) = False Then
            XmlData.Add("      <streetAddress>" + SecurityElement.Escape(Street) + "</streetAddress>")
        End If
        ' commonName follows all the optional subject fields, so it always comes last among the
        ' subject elements before the jurisdiction fields.
        XmlData.Add("      <commonName>" + SecurityElement.Escape(CommonName) + "</commonName>")
        If String.IsNullOrEmpty(JIcountry) = False Then
            XmlData.Add("      <jurisdictionOfIncorporationCountryName>" + SecurityElement.Escape(JIcountry) + "</jurisdictionOfIncorporationCountryName>")
        End If
        If String.IsNullOrEmpty(JIstateOrProvince) = False Then
            XmlData.Add("      <jurisdictionOfIncorporationStateOrProvinceName>" + SecurityElement.Escape(JIstateOrProvince) + "</jurisdictionOfIncorporationStateOrProvinceName>")
        End If
        If String.IsNullOrEmpty(JIlocality) = False Then
            XmlData.Add("      <jurisdictionOfIncorporationLocalityName>" + SecurityElement.Escape(JIlocality) + "</jurisdictionOfIncorporationLocalityName>")
        End If
        If String.IsNullOrEmpty(JInumber) = False Then
            XmlData.Add("      <jurisdictionOfIncorporationNumber>" + SecurityElement.Escape(JInumber) + "</jurisdictionOfIncorporationNumber>")
        End If
        XmlData.Add("    </subject>")
        ' These elements are written empty or with only a method attribute; this class supplies no
        ' content for them.
        XmlData.Add("    <subjectPublickeyInfo />")
        XmlData.Add("    <extensions>")
        XmlData.Add("      <subjectKeyIdentifier>")
        XmlData.Add("        <subjectKeyHash method=""SHA-1"" />")
        XmlData.Add("      </subjectKeyIdentifier>")

        XmlData.Add("      <authorityKeyIdentifier>")
        XmlData.Add("        <issuerKeyHash method=""SHA-1"" />")
        XmlData.Add("        <issuerSubject />")
        XmlData.Add("        <issuerSerialNumber />")
        XmlData.Add("      </authorityKeyIdentifier>")

        ' Example: BasicConst True with PathLen 0 yields cA "CA", pathLenConstraint 0 and five key
        ' usages; BasicConst False yields only cA "endEntity".
        If BasicConst = True Then
            XmlData.Add("      <basicConstraints critical=""critical"">")
            XmlData.Add("        <cA>CA</cA>")
            If (PathLen >= 0) Then
                XmlData.Add("        <pathLenConstraint>" + PathLen.ToString() + "</pathLenConstraint>")
            End If
            XmlData.Add("      </basicConstraints>")
            XmlData.Add("      <keyUsage critical=""non-critical"">")
            XmlData.Add("        digitalSignature,keyEncipherment,dataEncipherment,keyCertSign,cRLSign")
            XmlData.Add("      </keyUsage>")
        Else
            XmlData.Add("      <basicConstraints critical=""critical"">")
            XmlData.Add("        <cA>endEntity</cA>")
            XmlData.Add("      </basicConstraints>")
        End If

        If String.IsNullOrEmpty(PolicyURI) = False Then
            XmlData.Add("      <certificatePolicies>")
            XmlData.Add("        <policyInfo>")
            XmlData.Add("          <policyOID>" + PolicyOID + "</policyOID>")

            ' Only the first four characters decide: a value beginning "https" becomes CPSuri,
            ' while a plain sentence becomes userNotice text.
            If Left(PolicyURI, 4) = "http" Then
                XmlData.Add("          <CPSuri>" + SecurityElement.Escape(PolicyURI) + "</CPSuri>")
            Else
                XmlData.Add("          <userNotice>" + SecurityElement.Escape(PolicyURI) + "</userNotice>")
            End If
            XmlData.Add("        </policyInfo>")
            XmlData.Add("      </certificatePolicies>")
        End If
        If String.IsNullOrEmpty(CrlDistribution) = False Then
            XmlData.Add("      <cRLDistributionPoints>")
            XmlData.Add("        <distUrl>" + SecurityElement.Escape(CrlDistribution) + "</distUrl>")
            XmlData.Add("      </cRLDistributionPoints>")
        End If
        If String.IsNullOrEmpty(AuthInfo) = False Then
            XmlData.Add("      <AuthorityInfoAccess>")
            XmlData.Add("        <caIssuer>" + SecurityElement.Escape(AuthInfo) + "</caIssuer>")
            XmlData.Add("      </AuthorityInfoAccess>")
        End If
        ' Example: "C:\img\logo.png" has no "/", so the last "\" is used, Filename becomes
        ' "logo.png" and Extend "PNG".
        If String.IsNullOrEmpty(ImageFilename) = False Then
            '2011/04/27 JIS_X0149に対応
            Dim Filename As String
            Dim Extend As String
            Dim idx As Integer

            'Adobe Photoshop(4.0), Windows ビットマップ(4.0), CompuServeGIF, Targaファイル,
            'ZSoft PICTファイル, TIFF, JPEG, PNG, MacPaint, PhotoCD, PDF, RAW 対応

            idx = ImageFilename.LastIndexOf("/")
            ' The backslash is searched only when no "/" exists, so in a mixed path the name
            ' starts after the last "/", whatever backslashes follow it.
            If idx < 0 Then
                idx = ImageFilename.LastIndexOf("\")
            End If
            ' idx is -1 when the path has no separator, so the whole string is taken as the
            ' file name.
            Filename = ImageFilename.Substring(idx + 1)
            Extend = "unknown"
            Dim Periodnum As Integer
            Periodnum = Filename.LastIndexOf(".")
            ' With no period Extend stays "unknown"; with several, only the text after the last
            ' one is kept, so "a.tar.gz" gives "GZ".
            If Periodnum >= 0 Then
                Extend = Filename.Substring(Periodnum + 1).ToUpper
            End If
            XmlData.Add("      <originalData>")
            XmlData.Add("        <sequence>")
            XmlData.Add("          <oid>0.2.440.200280.100</oid>")
            XmlData.Add("          <boolean>false</boolean>")
            XmlData.Add("          <octetString>")
            XmlData.Add("            <sequence>")
            XmlData.Add("              <sequence>")
            XmlData.Add("                <oid>0.2.440.200280.100.100</oid>")
            XmlData.Add("                <utf8String>" + SecurityElement.Escape(Filename) + "</utf8String>")
            XmlData.Add("              </sequence>")
            XmlData.Add("              <sequence>")
            XmlData.Add("                <oid>0.2.440.200280.100.101</oid>")
            XmlData.Add("                <printableString>" + Extend + "</printableString>")
            XmlData.Add("              </sequence>")
            XmlData.Add("              <sequence>")
            XmlData.Add("                <oid>0.2.440.200280.100.201</oid>")
            XmlData.Add("                <bitString format=""file"">")
            ' The bitString carries the full ImageFilename path, not just Filename, after the "0,"
            ' prefix.
            XmlData.Add("                  0," + SecurityElement.Escape(ImageFilename))
            XmlData.Add("                </bitString>")
            XmlData.Add("              </sequence>")
            XmlData.Add("            </sequence>")
            XmlData.Add("          </octetString>")
            XmlData.Add("        </sequence>")
            XmlData.Add("      </originalData>")
        End If
        XmlData.Add("    </extensions>")
        XmlData.Add("  </certificate>")
        ' The wrapper appears only if at least one serial is nonzero; serials are listed in order
        ' 1, 2, 3 with zeros skipped, so withCert1 0 and withCert2 5 give a single entry of 5.
        If withCert1 <> 0 Or withCert2 <> 0 Or withCert3 <> 0 Then
            XmlData.Add("  <withCertificate>")
            If withCert1 <> 0 Then
                XmlData.Add("    <serialNumber>" + withCert1.ToString() + "</serialNumber>")
            End If
            If withCert2 <> 0 Then
                XmlData.Add("    <serialNumber>" + withCert2.ToString() + "</serialNumber>")
            End If
            If withCert3 <> 0 Then
                XmlData.Add("    <serialNumber>" + withCert3.ToString() + "</serialNumber>")
            End If
            XmlData.Add("  </withCertificate>")
        End If
        ' An empty or Nothing CsrFilename means the key must be described here; otherwise the CSR
        ' reference takes the place of the whole key block.
        If String.IsNullOrEmpty(CsrFilename) = True Then
            '指定によって場合分け
            If ProviderName = "Microsoft Base Cryptographic Provider v1.0" Then
                XmlData.Add("  <subjectPrivatekey key=""create"">")
                XmlData.Add("    <cryptographicProviderNames ProviderType=""PROV_RSA_FULL"">")
                XmlData.Add("      Microsoft Base Cryptographic Provider v1.0")
                XmlData.Add("    </cryptographicProviderNames>")
                XmlData.Add("    <keySize>" + Keysize.ToString() + "</keySize>")
                XmlData.Add("  </subjectPrivatekey>")
            ElseIf ProviderName = "Microsoft Enhanced RSA and AES Cryptographic Provider" Then
                XmlData.Add("  <subjectPrivatekey key=""create"">")
                XmlData.Add("    <cryptographicProviderNames ProviderType=""PROV_RSA_AES"">")
                XmlData.Add("      Microsoft Enhanced RSA and AES Cryptographic Provider")
                XmlData.Add("    </cryptographicProviderNames>")
                XmlData.Add("    <keySize>" + Keysize.ToString() + "</keySize>")
                XmlData.Add("  </subjectPrivatekey>")
            ElseIf ProviderName = "Microsoft Enhanced RSA and AES Cryptographic Provider (Prototype)" Then
                XmlData.Add("  <subjectPrivatekey key=""create"">")
                XmlData.Add("    <cryptographicProviderNames ProviderType=""PROV_RSA_AES"">")
                XmlData.Add("      Microsoft Enhanced RSA and AES Cryptographic Provider (Prototype)")
                XmlData.Add("    </cryptographicProviderNames>")
                XmlData.Add("    <keySize>" + Keysize.ToString() + "</keySize>")
                XmlData.Add("  </subjectPrivatekey>")
            Else
                ' Any other name, Nothing included, gives key="apply" with the name written as
                ' given, an HSMtype element and no keySize.
                XmlData.Add("  <subjectPrivatekey key=""apply"">")
                XmlData.Add("    <cryptographicProviderNames ProviderType=""PROV_RSA_FULL"">")
                XmlData.Add("      " + ProviderName)
                XmlData.Add("    </cryptographicProviderNames>")
                XmlData.Add("    <HSMtype>JPKI</HSMtype>")
                XmlData.Add("  </subjectPrivatekey>")
            End If

        Else
            XmlData.Add("  <csr format=""file"">")
            XmlData.Add("    " + SecurityElement.Escape(CsrFilename))
            XmlData.Add("  </csr>")
        End If
        ' Example: SSLrequire 7 gives output with MAP7; 0, 2 or any other unlisted value gives a
        ' bare output element.
        If SSLrequire = 1 Then
            XmlData.Add("  <output with=""SSLRequire"">")
        ElseIf SSLrequire = 7 Then
            XmlData.Add("  <output with=""MAP7"">")
        Else
            XmlData.Add("  <output>")
        End If

        ' The filename element is always written; a Nothing CertFilename leaves it empty rather
        ' than omitting it.
        XmlData.Add("    <filename extend=""" + CertExtend + """>" + SecurityElement.Escape(CertFilename) + "</filename>")

        If String.IsNullOrEmpty(CertPassword) = False Then
            XmlData.Add("    <password>" + SecurityElement.Escape(CertPassword) + "</password>")
        End If
        XmlData.Add("  </output>")
        XmlData.Add("</beginCertificate>")

        Try
            ' False truncates any existing file; StreamWriter's default encoding is UTF-8 without
            ' a byte order mark, which agrees with the declaration on the first line.
            Using fs As New System.IO.StreamWriter(XmlPath, False)
                For i As Integer = 0 To XmlData.Count - 1
                    fs.WriteLine(XmlData.Item(i))
                Next
                fs.Close()
            End Using
            Debug.WriteLine("XMLファイルを作成しました。")
            Debug.WriteLine("[" + XmlPath + "]")
        Catch e As Exception
            Debug.WriteLine("XMLファイルの作成に失敗しました。")
            Debug.WriteLine("[" + XmlPath + "]")
            Debug.WriteLine(e.Message)
            ' Setting rc to 1 skips the whole tool run below.
            rc = 1
        End Try

#Region "pelrelix"

        If rc = 0 Then
            Try
                Dim prcTimeout As Integer
                Dim prcFilename As String
                Dim prcArguments As String
                Dim prcExitcode As String
                Dim prcWaitFlag As Boolean


                ' 10 * 60 * 1000 = 600000 milliseconds, i.e. ten minutes.
                prcTimeout = 10 * 60 * 1000
                ' The directory is joined without a separator, so PelrelixExecDirectory must end
                ' with one.
                prcFilename = String.Format("{0}{1}", PelrelixExecDirectory, PelrelixExecName)
                ' Quoting keeps a request path that contains spaces as one argument to the tool.
                prcArguments = String.Format("""{0}""", XmlPath)
                Dim prc As Process
                prc = Process.Start(prcFilename, prcArguments)

                ' WaitForExit returns False when the timeout passes while the tool is still
                ' running.
                prcWaitFlag = prc.WaitForExit(prcTimeout)
                If prcWaitFlag = True Then
                    ' The exit code is held in a String here; the comparison with 0 and the
                    ' assignment to rc convert it back to a number.
                    prcExitcode = prc.ExitCode
                    If prcExitcode = 0 Then
                        Debug.WriteLine("証明書を発行しました。")
                        rc = 0
                        ' The request file is deleted only after a zero exit; on a nonzero exit it
                        ' is kept and its path is logged for inspection.
                        File.Delete(XmlPath)
                    Else
                        Debug.WriteLine("証明書の発行に失敗しました。")
                        Debug.WriteLine("終了コード " + prcExitcode.ToString())
                        rc = prcExitcode

                        ' LogFile.Logout receives the failure message, the exit code and the path
                        ' of the kept request file.
                        Dim logfile As New LogFile

                        logfile.Logout("証明書の発行に失敗しました。")
                        logfile.Logout("終了コード " + prcExitcode.ToString())
                        logfile.Logout("発行用XMLファイル " + XmlPath)

                    End If
                Else
                    Debug.WriteLine("証明書の発行でタイムアウトが発生しました。")
                    rc = 1
                    ' Kill is followed by an untimed wait, so the process has ended before it is
                    ' disposed and before the request file is deleted.
                    prc.Kill()
                    prc.WaitForExit()
                    prc.Dispose()

                    File.Delete(XmlPath)

                End If
            Catch e As Exception
                ' Reached when starting or waiting on the tool throws, for example when the
                ' executable is missing; rc becomes 1 and the request file is removed.
                Debug.WriteLine("証明書の発行に失敗しました。")
                Debug.WriteLine(e.Message)
                rc = 1

                File.Delete(XmlPath)

            End Try
        End If
#End Region

        Return rc

    End Function

End Class
