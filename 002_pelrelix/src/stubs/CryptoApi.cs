// Stand-in for the JPKI IC card (JPKI Crypto Service Provider) reached through the Windows
// CryptoAPI wrapper. No card reader and no CryptoAPI exist here: the card's certificate and its
// signing key are held in a PKCS#12 file named by the environment variable PELRELIX_JPKI_CARD,
// opened with the card's PIN from PELRELIX_JPKI_PIN (empty when unset). Signing is done for real
// with that key. Only the members that hsmJpki and privatekey's "apply" path call are here, in
// the CryptoAPI's forms (handles as uint, TRUE/FALSE as bool).
using System;
using System.Runtime.InteropServices;
using System.Security.Cryptography;
using System.Security.Cryptography.X509Certificates;

internal static unsafe class CryptoApi
{
    // The handles that the caller keeps (0 when none) and the card's certificate it read.
    public static uint hProv;
    public static uint hKey;
    public static uint hHash;
    public static byte* userCerData;
    public static uint userCerDataSize;

    // The card as opened: its certificate, its key, and the hash value set on the hash handle.
    private static X509Certificate2 card;
    private static string hashName;
    private static byte[] hashValue;

    /// <summary>
    /// Opens the card: only the provider "JPKI Crypto Service Provider" of type PROV_RSA_FULL (1),
    /// and only when the card file can be opened with the PIN.
    /// </summary>
    public static bool CryptAcquireContext(ref uint phProv, string pszContainer, string pszProvider, uint dwProvType, uint dwFlags)
    {
        string file = Environment.GetEnvironmentVariable("PELRELIX_JPKI_CARD");
        if (string.IsNullOrEmpty(file) || pszProvider != "JPKI Crypto Service Provider" || dwProvType != 1)
        {
            return false;
        }
        try
        {
            card = new X509Certificate2(file, Environment.GetEnvironmentVariable("PELRELIX_JPKI_PIN"), X509KeyStorageFlags.Exportable);
        }
        catch (CryptographicException)
        {
            return false;
        }
        phProv = 1;
        return true;
    }

    /// <summary>
    /// The card's signature key (AT_SIGNATURE = 2).
    /// </summary>
    public static bool CryptGetUserKey(uint hProv, uint dwKeySpec, ref uint phUserKey)
    {
        if (hProv != 1 || dwKeySpec != 2 || !card.HasPrivateKey)
        {
            return false;
        }
        phUserKey = 2;
        return true;
    }

    /// <summary>
    /// KP_CERTIFICATE (26): the card's certificate (DER). With pbData null only its size is given.
    /// </summary>
    public static bool CryptGetKeyParam(uint hKey, uint dwParam, byte* pbData, ref uint pdwDataLen, uint dwFlags)
    {
        if (hKey != 2 || dwParam != 26)
        {
            return false;
        }
        byte[] raw = card.RawData;
        if (pbData != null)
        {
            if (pdwDataLen < raw.Length)
            {
                return false;
            }
            Marshal.Copy(raw, 0, (IntPtr)pbData, raw.Length);
        }
        pdwDataLen = (uint)raw.Length;
        return true;
    }

    /// <summary>
    /// CALG_SHA1 (0x8004), CALG_SHA_256 (0x800c), CALG_SHA_384 (0x800d), CALG_SHA_512 (0x800e).
    /// </summary>
    public static bool CryptCreateHash(uint hProv, uint Algid, uint hKey, uint dwFlags, ref uint phHash)
    {
        switch (Algid)
        {
            case 0x8004: hashName = "SHA1"; break;
            case 0x800c: hashName = "SHA256"; break;
            case 0x800d: hashName = "SHA384"; break;
            case 0x800e: hashName = "SHA512"; break;
            default: return false;
        }
        if (hProv != 1)
        {
            return false;
        }
        hashValue = null;
        phHash = 3;
        return true;
    }

    /// <summary>
    /// HP_HASHVAL (2): sets the hash value, as long as the algorithm's hash.
    /// </summary>
    public static bool CryptSetHashParam(uint hHash, uint dwParam, byte* pbData, uint dwFlags)
    {
        if (hHash != 3 || dwParam != 2)
        {
            return false;
        }
        hashValue = new byte[HashAlgorithm.Create(hashName).HashSize / 8];
        Marshal.Copy((IntPtr)pbData, hashValue, 0, hashValue.Length);
        return true;
    }

    /// <summary>
    /// Signs the hash value with the card's key (PKCS #1 v1.5). The signature is given in
    /// little-endian order, as CryptSignHash gives it. With pbSignature null only its size is
    /// given.
    /// </summary>
    public static bool CryptSignHash(uint hHash, uint dwKeySpec, string sDescription, uint dwFlags, byte* pbSignature, ref uint pdwSigLen)
    {
        if (hHash != 3 || dwKeySpec != 2 || hashValue == null)
        {
            return false;
        }
        RSAPKCS1SignatureFormatter formatter = new RSAPKCS1SignatureFormatter(card.PrivateKey);
        formatter.SetHashAlgorithm(hashName);
        byte[] sign = formatter.CreateSignature(hashValue);
        if (pbSignature != null)
        {
            if (pdwSigLen < sign.Length)
            {
                return false;
            }
            Array.Reverse(sign);
            Marshal.Copy(sign, 0, (IntPtr)pbSignature, sign.Length);
        }
        pdwSigLen = (uint)sign.Length;
        return true;
    }

    public static bool CryptDestroyHash(uint hHash)
    {
        hashValue = null;
        return hHash == 3;
    }

    public static bool CryptReleaseContext(uint hProv, uint dwFlags)
    {
        card = null;
        return hProv == 1;
    }

    public static void* malloc(uint size)
    {
        return (void*)Marshal.AllocHGlobal((int)size);
    }

    public static void free(void* memblock)
    {
        Marshal.FreeHGlobal((IntPtr)memblock);
    }
}
