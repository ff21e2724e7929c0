/*
 * Reads and releases session state kept in static CryptoApi fields, so all instances share it:
 * getCertificate copies the certificate bytes into a managed array, and Dispose frees the hash,
 * buffer and provider context.
 */
using System;
using System.Runtime.InteropServices;

internal class hsmJpki : IDisposable
{
    public hsmJpki()
    {
    }

    /// <summary>
    /// The hash is destroyed before the provider context is released, as CryptoAPI hashes belong to
    /// a context; each field is reset so a second call does nothing.
    /// </summary>
    private unsafe void ReleaseResources()
    {
        if (CryptoApi.hHash != 0)
        {
            CryptoApi.CryptDestroyHash(CryptoApi.hHash);
        }
        CryptoApi.hHash = 0;
        if (CryptoApi.userCerData != null)
        {
            CryptoApi.free((void*)CryptoApi.userCerData);
        }
        CryptoApi.userCerData = null;
        CryptoApi.userCerDataSize = 0;
        if (CryptoApi.hProv != 0)
        {
            CryptoApi.CryptReleaseContext(CryptoApi.hProv, 0);
        }
        CryptoApi.hProv = 0;
        CryptoApi.hKey = 0;
    }

    public unsafe byte[] getCertificate()
    {
        byte[] array = null;
        // Returns null when no certificate is loaded.
        if (CryptoApi.userCerData != null)
        {
            array = new byte[(int)CryptoApi.userCerDataSize];
            int num = 0;
            while ((uint)num < CryptoApi.userCerDataSize)
            {
                array[num] = *((byte*)CryptoApi.userCerData + num);
                num++;
            }
        }
        return array;
    }

    protected virtual void Dispose([MarshalAs(UnmanagedType.U1)] bool disposing)
    {
        if (disposing)
        {
            ReleaseResources();
        }
    }

    public void Dispose()
    {
        Dispose(true);
        GC.SuppressFinalize(this);
    }
}
