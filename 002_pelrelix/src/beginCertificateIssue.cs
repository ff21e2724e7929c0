/// <summary>
/// Issues a certificate in two phases from an XML design and a file manager. xmlProcess first runs
/// a checking phase that fills a subject collection and four block collections. It stops on a code
/// of 3000 or more, or on any nonzero code when irregular mode is off; otherwise it passes the same
/// collections to an issuing phase. Between the phases it reads the serial number, country,
/// organization and common name from the subject for a log message. The return value is the largest
/// code from either phase, and never below zero.
/// </summary>
internal class beginCertificateIssue : System.IDisposable {
    /// <summary>
    /// Highest status code seen in the current call; the constructor sets it to -1 and each
    /// xmlProcess call resets it to 0.
    /// </summary>
    private int errCode;

    public beginCertificateIssue() {
        errCode = -1;
    }

    public int xmlProcess(xmlDesign XD, fileManagement FD) {
        intermediate subject;
        int result;
        string message;
        beginCertificateIssuePh2 phase2;
        beginCertificateIssuePh1 phase1;
        intermediate block2, block5, block4, block3;
        string commonName, organization, country;
        string serialNumber = null;

        country = null;
        organization = null;
        commonName = null;
        errCode = 0;
        subject = new intermediate();
        block2 = new intermediate();
        block3 = new intermediate();
        block4 = new intermediate();
        block5 = new intermediate();
        Module1.infoMessage("XMLの解析を開始します。");
        phase1 = new beginCertificateIssuePh1();
        result = phase1.xmlCheck(XD, FD, subject, block2, block3, block4, block5);
        if (phase1 != null) {
            ((System.IDisposable)phase1).Dispose();
        }
        // Example: a result of 1500 with irregular mode on skips this block, keeps 1500 in errCode
        // and goes on to issuing; a result of 3000 always stops here.
        if (result != 0 && (result >= 3000 || !Module1.irregularMode)) {
            Module1.infoMessage("エラーが発生しました。処理を中止します。");
            if (errCode < result) {
                errCode = result;
            }
            return errCode;
        }
        if (errCode < result) {
            errCode = result;
        }
        // Walks every subject entry; a repeated name overwrites the earlier value, and a name not
        // found stays null and prints as empty.
        subject.resetIndex();
        if (subject.getItem() != null) {
            do {
                if (subject.getItem() == "serialNumber") {
                    serialNumber = subject.getString();
                }
                if (subject.getItem() == "countryName") {
                    country = subject.getString();
                }
                if (subject.getItem() == "organizationName") {
                    organization = subject.getString();
                }
                if (subject.getItem() == "commonName") {
                    commonName = subject.getString();
                }
                subject.nextIndex();
            } while (subject.getItem() != null);
        }
        message = "証明書の作成を開始します。";
        message = message + "\n  シリアル番号 [" + serialNumber + "] 国 [" + country;
        message = message + "] 組織 [" + organization + "] 固有名称 [" + commonName + "]";
        Module1.infoMessage(message);
        // Only block2 is rewound here; the other blocks are passed on as phase 1 left them.
        block2.resetIndex();
        phase2 = new beginCertificateIssuePh2();
        result = phase2.issueCert(XD, FD, subject, block2, block3, block4, block5);
        if (phase2 != null) {
            ((System.IDisposable)phase2).Dispose();
        }
        // A phase 1 code accepted earlier is still returned even when phase 2 succeeds.
        if (result == 0) {
            Module1.infoMessage("証明書が作成されました。");
        } else {
            Module1.infoMessage("エラーが発生しました。処理を中止します。");
            if (errCode < result) {
                errCode = result;
            }
        }
        return errCode;
    }

    protected virtual void Dispose([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)] bool disposing) {
    }

    public void Dispose() {
        Dispose(true);
        System.GC.SuppressFinalize((object)this);
    }
}
