using System;
using System.Runtime.InteropServices;

internal partial class asn1
{
    /// <summary>
    /// Returns the full encoding (tag, length header and content) in a native block of buffSize
    /// bytes. The block is owned by this instance: the next getChar call or Dispose frees it with
    /// Module1.free.
    /// </summary>
    public unsafe byte* getChar()
    {
        byte[] buffer = this.getByte();
        if (this.buff != null)
        {
            Module1.free((void*)this.buff);
        }
        this.buff = (byte*)Marshal.AllocHGlobal(buffer.Length);
        Marshal.Copy(buffer, 0, (IntPtr)this.buff, buffer.Length);
        return this.buff;
    }
}
