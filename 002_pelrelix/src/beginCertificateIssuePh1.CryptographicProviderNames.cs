using System;

internal partial class beginCertificateIssuePh1 : IDisposable
{
    /// <summary>
    /// Reads a cryptographicProviderNames element: the CSP name as its value and the provider type
    /// in its ProviderType attribute, e.g. ProviderType="PROV_RSA_FULL". The name and type are kept
    /// in valueCSPprovName and valueCSPprovType, in imKey under "cryptographicProviderNames" and
    /// "ProviderType", and in fds under "Pn" and "Pt".
    /// </summary>
    private int tagCryptographicProviderNames()
    {
        int ecode = 0;
        int count = 0;
        int provType = -1;

        // The provider type constants of the Windows CryptoAPI.
        if (string.Equals(xds.getAttribute(), "ProviderType"))
        {
            switch (xds.getAttrValue())
            {
                case "PROV_RSA_FULL": provType = 1; break;
                case "PROV_RSA_SIG": provType = 2; break;
                case "PROV_DSS": provType = 3; break;
                case "PROV_FORTEZZA": provType = 4; break;
                case "PROV_MS_EXCHANGE": provType = 5; break;
                case "PROV_SSL": provType = 6; break;
                case "PROV_RSA_SCHANNEL": provType = 12; break;
                case "PROV_DSS_DH": provType = 13; break;
                case "PROV_DH_SCHANNEL": provType = 18; break;
                case "PROV_RSA_AES": provType = 24; break;
            }
        }
        // A missing attribute, another attribute or an unknown type gives 3259, and the value is
        // still read.
        if (provType < 0)
        {
            ecode = 3259;
            Module1.errorMessage(3259, "cryptographicProviderNamesタグの属性に間違いがあります。");
            Module1.errorMessage2("ProviderType属性に暗号プロバイダの種類を指定してください。");
        }
        countCryptographicProviderNames++;

        while (xds.nextElement())
        {
            if (xds.getType() == "E" && xds.getElement() == "cryptographicProviderNames")
            {
                if (count == 0)
                {
                    ecode = ecode < 1253 ? 1253 : ecode;
                    Module1.errorMessage(1253, "cryptographicProviderNamesタグの子要素が指定されていません。");
                }
                break;
            }
            else if (xds.getType() == "V")
            {
                if (xds.getElement().Length == 0)
                {
                    ecode = ecode < 1254 ? 1254 : ecode;
                    Module1.errorMessage(1254, "cryptographicProviderNamesタグの子要素を記述してください。");
                }
                else if (provType >= 0)
                {
                    valueCSPprovName = xds.getElement();
                    valueCSPprovType = provType;
                    imKey.stackElementString("cryptographicProviderNames", valueCSPprovName);
                    imKey.stackElementInt64("ProviderType", provType);
                    fds.stackElementString("Pn", valueCSPprovName);
                    fds.stackElementInt64("Pt", provType);
                }
                // Every value counts, so a second value always raises 1252.
                count++;
                if (count > 1)
                {
                    ecode = ecode < 1252 ? 1252 : ecode;
                    Module1.errorMessage(1252, "cryptographicProviderNamesタグの子要素が二回以上指定されています。");
                }
            }
            else if (xds.getType() == "T")
            {
                ecode = ecode < 3250 ? 3250 : ecode;
                Module1.errorMessage(3250, "cryptographicProviderNamesタグが閉じていません。");
                // Stepping back leaves the unexpected tag for the caller to read.
                xds.backElement();
                break;
            }
            else
            {
                ecode = ecode < 5005 ? 5005 : ecode;
                Module1.errorMessage(5005, "タグの解析ができません。");
                Module1.errorMessage2(xds.getElement() + "(" + xds.getType() + ")に問題があります。");
                break;
            }
        }

        return ecode;
    }
}
