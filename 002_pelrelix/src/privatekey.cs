using System;
using System.Runtime.InteropServices;
using System.Security.Cryptography;

/// <summary>
/// 署名に使う秘密鍵です。
/// The key is held in an RSACryptoServiceProvider: loaded from the N, E, D, P, Q, DP, DQ and
/// InverseQ parts when they are set, or created with the key size when N is not set. The provider
/// name is only recorded; the provider type chooses the CspParameters type. With HSM type "JPKI"
/// the key stays on the card and the signature is made through CryptoApi.
/// </summary>
internal class privatekey : IDisposable
{
    private string cspName;
    private int cspType;
    private string hsmType;
    private int keySize;
    private string signatureAlgorithm;

    private byte[] valueN;
    private byte[] valueE;
    private byte[] valueD;
    private byte[] valueP;
    private byte[] valueQ;
    private byte[] valueDP;
    private byte[] valueDQ;
    private byte[] valueInverseQ;

    private RSACryptoServiceProvider rsaProvider;
    private hsmJpki card;

    public privatekey()
    {
        cspName = null;
        cspType = 0;
        hsmType = null;
        keySize = 0;
        signatureAlgorithm = null;
        rsaProvider = null;
        card = null;
    }

    /// <summary>
    /// 暗号プロバイダ名と種別(PROV_RSA_FULL = 1, PROV_RSA_AES = 24)を設定する．
    /// </summary>
    public void setCspName(string CN, int CT)
    {
        cspName = CN;
        cspType = CT;
    }

    /// <summary>
    /// HSMの種別を設定する．"JPKI" のときはカードの鍵を使う．
    /// </summary>
    public void setHsmType(string HT)
    {
        hsmType = HT;
    }

    public void setKeySize(int KS)
    {
        keySize = KS;
    }

    /// <summary>
    /// 署名のハッシュ名("SHA-1", "SHA-256", ...)を設定する．
    /// </summary>
    public void setSignatureAlgorithm(string SA)
    {
        signatureAlgorithm = SA;
    }

    public void setN(byte[] VL) { valueN = VL; }
    public void setE(byte[] VL) { valueE = VL; }
    public void setD(byte[] VL) { valueD = VL; }
    public void setP(byte[] VL) { valueP = VL; }
    public void setQ(byte[] VL) { valueQ = VL; }
    public void setDP(byte[] VL) { valueDP = VL; }
    public void setDQ(byte[] VL) { valueDQ = VL; }
    public void setInverseQ(byte[] VL) { valueInverseQ = VL; }

    /// <summary>
    /// Makes the key usable for getSignHash. Returns false, after a message, when the parts do not
    /// form a key or the card cannot be opened.
    /// </summary>
    [return: MarshalAs(UnmanagedType.U1)]
    public bool prepareProvider()
    {
        if (hsmType == "JPKI")
        {
            return prepareCard();
        }
        try
        {
            CspParameters cp = new CspParameters(cspType > 0 ? cspType : 1);
            if (valueN != null)
            {
                rsaProvider = new RSACryptoServiceProvider(cp);
                rsaProvider.PersistKeyInCsp = false;
                RSAParameters rp = new RSAParameters();
                rp.Modulus = valueN;
                rp.Exponent = valueE;
                // 秘密鍵の部分があるときだけ設定する
                if (valueD != null)
                {
                    rp.D = valueD;
                    rp.P = valueP;
                    rp.Q = valueQ;
                    rp.DP = valueDP;
                    rp.DQ = valueDQ;
                    rp.InverseQ = valueInverseQ;
                }
                rsaProvider.ImportParameters(rp);
            }
            else
            {
                // 指定の鍵長で新しい鍵を作る
                rsaProvider = new RSACryptoServiceProvider(keySize > 0 ? keySize : 2048, cp);
                rsaProvider.PersistKeyInCsp = false;
                rsaProvider.ExportParameters(false);
            }
            keySize = rsaProvider.KeySize;
        }
        catch (Exception e)
        {
            Module1.errorMessage(10116, "秘密鍵の準備に失敗しました。");
            Module1.errorMessage2(e.Message);
            return false;
        }
        return true;
    }

    /// <summary>
    /// Signs the hash (PKCS #1 v1.5) with the hash named by setSignatureAlgorithm, SHA-1 when none
    /// was set. Returns null when the key cannot sign it, for example a SHA-224 hash.
    /// </summary>
    public byte[] getSignHash(byte[] HS)
    {
        string name;

        if (signatureAlgorithm == "SHA-256") name = "SHA256";
        else if (signatureAlgorithm == "SHA-384") name = "SHA384";
        else if (signatureAlgorithm == "SHA-512") name = "SHA512";
        else if (signatureAlgorithm == "SHA-224") name = null;
        else name = "SHA1";

        try
        {
            if (name == null)
            {
                return null;
            }
            if (hsmType == "JPKI")
            {
                return signByCard(HS, name);
            }
            if (rsaProvider == null)
            {
                return null;
            }
            return rsaProvider.SignHash(HS, CryptoConfig.MapNameToOID(name));
        }
        catch (Exception e)
        {
            Module1.errorMessage2(e.Message);
            return null;
        }
    }

    /// <summary>
    /// The provider after prepareProvider, or null for a key on the card.
    /// </summary>
    public RSACryptoServiceProvider getProvider()
    {
        return rsaProvider;
    }

    /// <summary>
    /// The card's certificate (DER) after prepareProvider with HSM type JPKI, otherwise null.
    /// </summary>
    public byte[] getCardCertificate()
    {
        if (card == null)
        {
            return null;
        }
        return card.getCertificate();
    }

    public int getKeySize()
    {
        return keySize;
    }

    /// <summary>
    /// Opens the card's provider (CryptoAPI style, through CryptoApi), takes its signature key and
    /// reads its certificate into CryptoApi.userCerData, where hsmJpki.getCertificate finds it.
    /// </summary>
    [return: MarshalAs(UnmanagedType.U1)]
    private unsafe bool prepareCard()
    {
        uint prov = 0, key = 0, size = 0;

        card = new hsmJpki();
        // AT_SIGNATURE = 2, KP_CERTIFICATE = 26
        if (CryptoApi.CryptAcquireContext(ref prov, null, cspName, (uint)cspType, 0))
        {
            CryptoApi.hProv = prov;
            if (CryptoApi.CryptGetUserKey(prov, 2, ref key))
            {
                CryptoApi.hKey = key;
                if (CryptoApi.CryptGetKeyParam(key, 26, null, ref size, 0))
                {
                    byte* data = (byte*)CryptoApi.malloc(size);
                    CryptoApi.userCerData = data;
                    if (CryptoApi.CryptGetKeyParam(key, 26, data, ref size, 0))
                    {
                        CryptoApi.userCerDataSize = size;
                        return true;
                    }
                }
            }
        }
        Module1.errorMessage(10116, "カードの秘密鍵が使えません。");
        Module1.errorMessage2(cspName + " (" + hsmType + ")");
        return false;
    }

    /// <summary>
    /// Signs the hash with the card's signature key. CryptSignHash returns the signature in
    /// little-endian order, so it is reversed.
    /// </summary>
    private unsafe byte[] signByCard(byte[] HS, string name)
    {
        uint hash = 0, size = 0;
        uint alg;
        byte[] sign = null;

        // CALG_SHA1, CALG_SHA_256, CALG_SHA_384, CALG_SHA_512
        if (name == "SHA256") alg = 0x800c;
        else if (name == "SHA384") alg = 0x800d;
        else if (name == "SHA512") alg = 0x800e;
        else alg = 0x8004;

        if (CryptoApi.CryptCreateHash(CryptoApi.hProv, alg, 0, 0, ref hash))
        {
            CryptoApi.hHash = hash;
            fixed (byte* hp = HS)
            {
                // HP_HASHVAL = 2, AT_SIGNATURE = 2
                if (CryptoApi.CryptSetHashParam(hash, 2, hp, 0) && CryptoApi.CryptSignHash(hash, 2, null, 0, null, ref size))
                {
                    sign = new byte[size];
                    fixed (byte* sp = sign)
                    {
                        if (!CryptoApi.CryptSignHash(hash, 2, null, 0, sp, ref size))
                        {
                            sign = null;
                        }
                    }
                }
            }
            CryptoApi.CryptDestroyHash(hash);
            CryptoApi.hHash = 0;
        }
        if (sign != null)
        {
            Array.Reverse(sign);
        }
        return sign;
    }

    protected virtual void Dispose([MarshalAs(UnmanagedType.U1)] bool disposing)
    {
        if (disposing)
        {
            if (rsaProvider != null)
            {
                rsaProvider.Clear();
            }
            rsaProvider = null;
            if (card != null)
            {
                card.Dispose();
            }
            card = null;
        }
    }

    public void Dispose()
    {
        Dispose(true);
        GC.SuppressFinalize(this);
    }
}
