/*
 * Builds and reads ASN.1 TLV (tag, length, value) encodings, one element per instance, holding an
 * identifier byte in tag, content bytes in value and their count in length. Every setter fills
 * those three fields and then calls calcSize, so buffSize always holds the full encoded size of
 * tag byte, length header and content. getByte writes that encoding, and the constructed setters
 * (setSequence, setSet, setChoice, setCSA0 with a child) join the encodings of child instances, so
 * children must be set before the parent is built. setHEXA, setBASE64, setFILE and setChar go the
 * other way, taking apart one existing encoding into tag, length and content. Dispose frees an
 * unmanaged buffer through Module1.free.
 */
using System;
using System.Runtime.InteropServices;
using System.Text;

internal partial class asn1 : IDisposable
{
    // Fields
    private byte tag;
    /// <summary>
    /// Number of content bytes only, without tag or length header. getByte copies exactly this many
    /// bytes from value, so value must hold at least that many.
    /// </summary>
    private long length;
    /// <summary>
    /// Unmanaged pointer. This file only clears it, freeing it through Module1.free in
    /// ReleaseBuffers.
    /// </summary>
    private unsafe byte* buff;
    /// <summary>
    /// Full encoded size: tag byte, length header and content. calcSize sets it after each setter
    /// and getByte sets it again; the constructed setters read it on each child to size and place
    /// that child's bytes.
    /// </summary>
    private int buffSize;
    /// <summary>
    /// Content bytes without header. Setters give it a new array each time instead of writing into
    /// the old one.
    /// </summary>
    private byte[] value;

    // Methods
    public unsafe asn1()
    {
        // A fresh instance has buffSize 0, so getSize returns 0 and, passed as a child to
        // setSequence and the like, it adds no bytes: the copy count is read before the child's
        // getByte runs.
        this.tag = 0;
        this.length = 0L;
        this.value = null;
        this.buff = null;
        this.buffSize = 0;
    }
    /// <summary>
    /// Frees the unmanaged buffer at most once. The pointer is nulled after the free, so a second
    /// call skips Module1.free. buffSize is zeroed only in that branch; tag and length are left as
    /// they are.
    /// </summary>
    private unsafe void ReleaseBuffers()
    {
        byte* buff = this.buff;
        if (buff != null)
        {
            Module1.free((void*) buff);
            this.buff = null;
            this.buffSize = 0;
        }
        // Drops the reference to the content array so it can be collected.
        if (this.value != null)
        {
            this.value = null;
        }
    }

    /// <summary>
    /// The byte[] setters share one pattern: set the tag, take VL.Length as length, copy VL into a
    /// new array, then calcSize. Because of the copy, later changes to VL do not reach this
    /// element. Any length is taken, and a null VL throws at VL.Length.
    /// </summary>
    [return: MarshalAs(UnmanagedType.U1)]
    public bool setBoolean(byte[] VL)
    {
        this.tag = 1;
        this.length = VL.Length;
        this.value = new byte[(int)this.length];
        VL.CopyTo(this.value, 0);
        this.calcSize();
        return true;
    }

    /// <summary>
    /// One content byte, FF for true and 00 for false, so the full encoding is 01 01 FF or 01 01 00
    /// and buffSize is 3.
    /// </summary>
    [return: MarshalAs(UnmanagedType.U1)]
    public bool setBoolean([MarshalAs(UnmanagedType.U1)] bool VL)
    {
        this.tag = 1;
        this.length = 1L;
        this.value = new byte[1];
        byte octet = VL ? ((byte) 0xff) : ((byte) 0);
        this.value[0] = octet;
        this.calcSize();
        return true;
    }

    /// <summary>
    /// Tag 2 with the caller's two's-complement bytes kept unchanged; no leading bytes are dropped,
    /// unlike the long overload.
    /// </summary>
    [return: MarshalAs(UnmanagedType.U1)]
    public bool setInteger(byte[] VL)
    {
        this.tag = 2;
        this.length = VL.Length;
        this.value = new byte[(int)this.length];
        VL.CopyTo(this.value, 0);
        this.calcSize();
        return true;
    }

    /// <summary>
    /// Stores VL as big-endian two's-complement content with leading zero bytes dropped. 300
    /// becomes 01 2C, and 0 keeps a single 00 byte. A positive value whose first kept byte is 0x80
    /// or more keeps one 00 before it, so 201 becomes 00 C9. A negative value has a nonzero top
    /// byte, so all eight bytes are kept; -1 becomes eight FF bytes.
    /// </summary>
    [return: MarshalAs(UnmanagedType.U1)]
    public bool setInteger(long VL)
    {
        byte[] bytes = BitConverter.GetBytes(VL);
        // GetBytes puts the least significant byte first on little-endian machines, so the scan
        // for the top byte starts at index 7 and moves down; the else branch mirrors it for
        // big-endian order.
        if (BitConverter.IsLittleEndian)
        {
            int to;
            // top stops on the highest nonzero byte, or at index 0, so a value of 0 still keeps
            // one byte.
            int top = 7;
            while (bytes[top] == 0)
            {
                top--;
                if (top <= 0)
                {
                    break;
                }
            }
            // Only positive values get the extra byte, so their top content bit stays 0. A
            // negative long always has a nonzero top byte, so all eight bytes are already kept.
            if (VL > 0 && bytes[top] >= 0x80) top++;
            this.tag = 2;
            this.length = top + 1;
            this.value = new byte[(int)this.length];
            // Copies from top down to index 0, which reverses the little-endian order into
            // big-endian content. For 300 the bytes are 2C 01 00…, top ends at 1, length is 2 and
            // value is bytes[1] then bytes[0].
            for (to = 0; top >= 0; top--)
            {
                this.value[to] = bytes[top];
                to++;
            }
        }
        else
        {
            int to;
            // Here the most significant byte is first, so top moves up from index 0 to the first
            // nonzero byte, stopping at 7. For 300 the bytes are six 00 bytes then 01 2C, top
            // stops at 6 and length is 8 - 6 = 2.
            int top = 0;
            while (bytes[top] == 0)
            {
                top++;
                if (top >= 7)
                {
                    break;
                }
            }
            // Moving top back by one takes in the 00 byte just before it, as the extra leading
            // zero.
            if (VL > 0 && bytes[top] >= 0x80) top--;
            this.tag = 2;
            this.length = 8 - top;
            this.value = new byte[(int)this.length];
            to = 0;
            // Copies from top through index 7 in the order they already have, which is big-endian.
            while (top <= 7)
            {
                this.value[to] = bytes[top];
                to++;
                top++;
            }
        }
        this.calcSize();
        return true;
    }

    /// <summary>
    /// VL must already start with the byte that holds the unused-bit count, because it is copied
    /// unchanged.
    /// </summary>
    [return: MarshalAs(UnmanagedType.U1)]
    public bool setBitString(byte[] VL)
    {
        this.tag = 3;
        this.length = VL.Length;
        this.value = new byte[(int)this.length];
        VL.CopyTo(this.value, 0);
        this.calcSize();
        return true;
    }

    /// <summary>
    /// Content is one leading byte and then VL, so length is VL.Length + 1.
    /// </summary>
    [return: MarshalAs(UnmanagedType.U1)]
    public bool setBitString(int NU, byte[] VL)
    {
        this.tag = 3;
        this.length = VL.Length + 1;
        this.value = new byte[(int)this.length];
        // The remainder keeps the unused-bit count between 0 and 7 for a non-negative NU. NU = 12
        // gives a leading byte of 04.
        this.value[0] = (byte)(NU % 8);
        VL.CopyTo(this.value, 1);
        this.calcSize();
        return true;
    }

    /// <summary>
    /// Tag 4, content copied unchanged.
    /// </summary>
    [return: MarshalAs(UnmanagedType.U1)]
    public bool setOctetString(byte[] VL)
    {
        this.tag = 4;
        this.length = VL.Length;
        this.value = new byte[(int)this.length];
        VL.CopyTo(this.value, 0);
        this.calcSize();
        return true;
    }

    /// <summary>
    /// Length 0 gives the two-byte encoding 05 00 and buffSize 2. value is left as it was, and
    /// getByte reads none of it.
    /// </summary>
    [return: MarshalAs(UnmanagedType.U1)]
    public bool setNull()
    {
        this.tag = 5;
        this.length = 0L;
        this.calcSize();
        return true;
    }

    /// <summary>
    /// VL must already be the encoded arc bytes, without tag or length, because it is copied
    /// unchanged.
    /// </summary>
    [return: MarshalAs(UnmanagedType.U1)]
    public bool setOID(byte[] VL)
    {
        this.tag = 6;
        this.length = VL.Length;
        this.value = new byte[(int)this.length];
        VL.CopyTo(this.value, 0);
        this.calcSize();
        return true;
    }

    [return: MarshalAs(UnmanagedType.U1)]
    public bool setOID(string VL)
    {
        int i;
        // Splits on dots. The first two arcs go into one byte and each later arc becomes a
        // base-128 group.
        string[] arcs = VL.Split(new char[] { '.' });
        // The text length bounds the output. The first two arcs take at least three characters and
        // give one byte, and each later arc takes a dot and at least one digit, while a decimal
        // number never needs more base-128 digits than decimal digits.
        byte[] encoded = new byte[VL.Length];
        // First byte is 40 times the first arc plus the second: "1.2" gives 42, or 0x2A.
        int first = (Convert.ToInt16(arcs[0]) * 40) + Convert.ToInt16(arcs[1]);
        encoded[0] = (byte)first;
        // index points at the third arc, and to at the first free byte after the merged one.
        int index = 2;
        int to = 1;
        if (index < arcs.Length)
        {
            int left;
            do
            {
                int octets = 1;
                int rest = Convert.ToInt32(arcs[index]);
                // Each division by 128 removes one base-128 digit, so octets ends as the number of
                // 7-bit groups. Values below 128 need one byte.
                if (rest >= 0x80)
                {
                    do
                    {
                        rest /= 0x80;
                        octets++;
                    }
                    while (rest >= 0x80);
                }
                // The arc is parsed again because rest was used up by the divisions.
                int arc = Convert.ToInt32(arcs[index]);
                if (octets > 1)
                {
                    // shift starts at the highest 7-bit group: 7 for two groups, 14 for three.
                    int shift = (octets * 7) - 7;
                    for (left = octets - 1; left > 0; left--)
                    {
                        // Every group but the last has bit 0x80 set to show that more bytes
                        // follow. The byte cast drops the bits above the group. For 840, 840 >> 7
                        // is 6, written as 0x86.
                        encoded[to] = (byte)(((uint)(arc >> shift)) | 0x80);
                        shift -= 7;
                        to++;
                    }
                }
                // The last group has bit 0x80 clear, which ends the arc. 840 & 0x7F is 0x48, so
                // "1.2.840" gives 2A 86 48.
                encoded[to] = (byte)(((byte)arc) & 0x7f);
                to++;
                index++;
            }
            while (index < arcs.Length);
        }
        this.tag = 6;
        this.length = to;
        this.value = new byte[(int)this.length];
        for (i = 0; i < this.length; i++)
        {
            this.value[i] = encoded[i];
        }
        this.calcSize();
        return true;
    }

    /// <summary>
    /// Tag 10, content copied unchanged.
    /// </summary>
    [return: MarshalAs(UnmanagedType.U1)]
    public bool setEnumerated(byte[] VL)
    {
        this.tag = 10;
        this.length = VL.Length;
        this.value = new byte[(int)this.length];
        VL.CopyTo(this.value, 0);
        this.calcSize();
        return true;
    }

    /// <summary>
    /// Drops leading zero bytes and keeps one 00 before a first byte of 0x80 or more as
    /// setInteger(long) does, under tag 10.
    /// </summary>
    [return: MarshalAs(UnmanagedType.U1)]
    public bool setEnumerated(long VL)
    {
        // The byte trimming is the same as in setInteger(long), so both give the same content for
        // the same number. With 128 on little-endian, top stops at 0 on the 0x80 byte and moves to
        // 1, giving 00 80. With -2 the top byte is FF, the loop never runs and all eight bytes FF
        // … FE are kept.
        byte[] bytes = BitConverter.GetBytes(VL);
        if (BitConverter.IsLittleEndian)
        {
            int to;
            int top = 7;
            while (bytes[top] == 0)
            {
                top--;
                if (top <= 0)
                {
                    break;
                }
            }
            if (VL > 0 && bytes[top] >= 0x80) top++;
            this.tag = 10;
            this.length = top + 1;
            this.value = new byte[(int)this.length];
            for (to = 0; top >= 0; top--)
            {
                this.value[to] = bytes[top];
                to++;
            }
        }
        else
        {
            int to;
            int top = 0;
            while (bytes[top] == 0)
            {
                top++;
                if (top >= 7)
                {
                    break;
                }
            }
            if (VL > 0 && bytes[top] >= 0x80) top--;
            this.tag = 10;
            this.length = 8 - top;
            this.value = new byte[(int)this.length];
            to = 0;
            while (top <= 7)
            {
                this.value[to] = bytes[top];
                to++;
                top++;
            }
        }
        this.calcSize();
        return true;
    }

    /// <summary>
    /// Tag 12, with the caller's bytes copied unchanged.
    /// </summary>
    [return: MarshalAs(UnmanagedType.U1)]
    public bool setUTF8String(byte[] VL)
    {
        this.tag = 12;
        this.length = VL.Length;
        this.value = new byte[(int)this.length];
        VL.CopyTo(this.value, 0);
        this.calcSize();
        return true;
    }

    /// <summary>
    /// The string overloads return false when an exception is thrown instead of letting it escape.
    /// The tag is set before the encoding runs, so on a null VL the tag is already 12 while length
    /// and value keep their earlier contents.
    /// </summary>
    [return: MarshalAs(UnmanagedType.U1)]
    public bool setUTF8String(string VL)
    {
        bool ok;
        try
        {
            this.tag = 12;
            UTF8Encoding encoding = new UTF8Encoding();
            // GetByteCount and GetBytes give the same count, so length matches value. A default
            // UTF8Encoding writes no byte-order mark; "é" becomes C3 A9, length 2.
            this.length = encoding.GetByteCount(VL);
            this.value = encoding.GetBytes(VL);
            this.calcSize();
            ok = true;
        }
        catch (Exception)
        {
            ok = false;
        }
        return ok;
    }

    /// <summary>
    /// Tag 0x13, content copied unchanged.
    /// </summary>
    [return: MarshalAs(UnmanagedType.U1)]
    public bool setPrintableString(byte[] VL)
    {
        this.tag = 0x13;
        this.length = VL.Length;
        this.value = new byte[(int)this.length];
        VL.CopyTo(this.value, 0);
        this.calcSize();
        return true;
    }

    [return: MarshalAs(UnmanagedType.U1)]
    public bool setPrintableString(string VL)
    {
        bool ok;
        try
        {
            this.tag = 0x13;
            // ASCIIEncoding turns any character above 0x7F into '?' (0x3F), so this path does not
            // throw for such characters, and any ASCII text is taken.
            ASCIIEncoding encoding = new ASCIIEncoding();
            this.length = encoding.GetByteCount(VL);
            this.value = encoding.GetBytes(VL);
            this.calcSize();
            ok = true;
        }
        catch (Exception)
        {
            ok = false;
        }
        return ok;
    }

    /// <summary>
    /// Tag 0x16, content copied unchanged.
    /// </summary>
    [return: MarshalAs(UnmanagedType.U1)]
    public bool setIA5String(byte[] VL)
    {
        this.tag = 0x16;
        this.length = VL.Length;
        this.value = new byte[(int)this.length];
        VL.CopyTo(this.value, 0);
        this.calcSize();
        return true;
    }

    [return: MarshalAs(UnmanagedType.U1)]
    public bool setIA5String(string VL)
    {
        bool ok;
        try
        {
            this.tag = 0x16;
            // Same ASCII path as setPrintableString(string) under tag 0x16; "é" is stored as 3F.
            ASCIIEncoding encoding = new ASCIIEncoding();
            this.length = encoding.GetByteCount(VL);
            this.value = encoding.GetBytes(VL);
            this.calcSize();
            ok = true;
        }
        catch (Exception)
        {
            ok = false;
        }
        return ok;
    }

    /// <summary>
    /// Tag 30, content copied unchanged.
    /// </summary>
    [return: MarshalAs(UnmanagedType.U1)]
    public bool setBMPString(byte[] VL)
    {
        this.tag = 30;
        this.length = VL.Length;
        this.value = new byte[(int)this.length];
        VL.CopyTo(this.value, 0);
        this.calcSize();
        return true;
    }

    [return: MarshalAs(UnmanagedType.U1)]
    public bool setBMPString(string VL)
    {
        bool ok;
        try
        {
            this.tag = 30;
            // Big-endian UTF-16 with two bytes per UTF-16 code unit, so "A" becomes 00 41. The
            // byte-order-mark flag only affects GetPreamble, so GetBytes adds no mark. A character
            // outside the Basic Multilingual Plane becomes a surrogate pair of four bytes.
            UnicodeEncoding encoding = new UnicodeEncoding(true, true);
            this.length = encoding.GetByteCount(VL);
            this.value = encoding.GetBytes(VL);
            this.calcSize();
            ok = true;
        }
        catch (Exception)
        {
            ok = false;
        }
        return ok;
    }

    /// <summary>
    /// Tag 0x17, content copied unchanged.
    /// </summary>
    [return: MarshalAs(UnmanagedType.U1)]
    public bool setUTCTime(byte[] VL)
    {
        this.tag = 0x17;
        this.length = VL.Length;
        this.value = new byte[(int)this.length];
        VL.CopyTo(this.value, 0);
        this.calcSize();
        return true;
    }

    [return: MarshalAs(UnmanagedType.U1)]
    public bool setUTCTime(DateTime VL)
    {
        int i;
        int index;
        string shortText;
        // Dates before 2050 use a two-digit year in 13 characters, such as 491231235959Z. From
        // 2050 on, the 15-character four-digit-year form is written under the GeneralizedTime tag 0x18.
        DateTime cutoff = new DateTime(2050, 1, 1, 0, 0, 0);
        // VL is formatted as given; its Kind is not checked and no conversion to UTC is made. The
        // Z is literal text in the format.
        if (VL < cutoff)
        {
            this.length = 13L;
            this.value = new byte[13];
            shortText = VL.ToString("yyMMddHHmmss'Z'");
            for (i = 0; i < shortText.Length; i++)
            {
                // Each character of the formatted text is a digit or Z, so casting it to a byte
                // gives its ASCII code.
                this.value[i] = (byte)shortText[i];
            }
        }
        else
        {
            this.length = 15L;
            this.value = new byte[15];
            string longText = VL.ToString("yyyyMMddHHmmss'Z'");
            for (index = 0; index < longText.Length; index++)
            {
                this.value[index] = (byte)longText[index];
            }
        }
        // Same comparison as above picks the tag. 2050-01-01 00:00:00 gives tag 0x18 and the
        // content 20500101000000Z.
        this.tag = (VL < cutoff) ? ((byte) 0x17) : ((byte) 0x18);
        this.calcSize();
        return true;
    }

    /// <summary>
    /// Tag 0x30 over content the caller has already built from child encodings; it is copied
    /// unchanged.
    /// </summary>
    [return: MarshalAs(UnmanagedType.U1)]
    public bool setSequence(byte[] VL)
    {
        this.tag = 0x30;
        this.length = VL.Length;
        this.value = new byte[(int)this.length];
        VL.CopyTo(this.value, 0);
        this.calcSize();
        return true;
    }

    [return: MarshalAs(UnmanagedType.U1)]
    public bool setSequence(asn1 VL1, asn1 VL2, asn1 VL3, asn1 VL4, asn1 VL5, asn1 VL6, asn1 VL7, asn1 VL8, asn1 VL9)
    {
        this.tag = 0x30;
        // Content length is the sum of the children's full sizes. An INTEGER 5 child (02 01 05,
        // size 3) and a NULL child (05 00, size 2) give 5, and the parent becomes 30 05 02 01 05
        // 05 00.
        this.length = ((((((((VL1.buffSize + VL2.buffSize) + VL3.buffSize) + VL4.buffSize) + VL5.buffSize) + VL6.buffSize) + VL7.buffSize) + VL8.buffSize) + VL9.buffSize);
        this.value = new byte[(int)this.length];
        // The size is read before getByte runs, and getByte returns exactly buffSize bytes once
        // calcSize has run for that child. getByte also sets the child's buffSize again, to the
        // same value.
        int size1 = VL1.buffSize;
        Array.ConstrainedCopy(VL1.getByte(), 0, this.value, 0, size1);
        // to advances by each child's size, so the children sit back to back with no
        // gaps.
        int to = size1;
        int size2 = VL2.buffSize;
        Array.ConstrainedCopy(VL2.getByte(), 0, this.value, to, size2);
        to = size2 + to;
        int size3 = VL3.buffSize;
        Array.ConstrainedCopy(VL3.getByte(), 0, this.value, to, size3);
        to = size3 + to;
        int size4 = VL4.buffSize;
        Array.ConstrainedCopy(VL4.getByte(), 0, this.value, to, size4);
        to = size4 + to;
        int size5 = VL5.buffSize;
        Array.ConstrainedCopy(VL5.getByte(), 0, this.value, to, size5);
        to = size5 + to;
        int size6 = VL6.buffSize;
        Array.ConstrainedCopy(VL6.getByte(), 0, this.value, to, size6);
        to = size6 + to;
        int size7 = VL7.buffSize;
        Array.ConstrainedCopy(VL7.getByte(), 0, this.value, to, size7);
        to = size7 + to;
        int size8 = VL8.buffSize;
        Array.ConstrainedCopy(VL8.getByte(), 0, this.value, to, size8);
        to = size8 + to;
        int size9 = VL9.buffSize;
        Array.ConstrainedCopy(VL9.getByte(), 0, this.value, to, size9);
        this.calcSize();
        return true;
    }

    /// <summary>
    /// Same layout for eight children, placed in argument order. A child passed twice is written
    /// twice.
    /// </summary>
    [return: MarshalAs(UnmanagedType.U1)]
    public bool setSequence(asn1 VL1, asn1 VL2, asn1 VL3, asn1 VL4, asn1 VL5, asn1 VL6, asn1 VL7, asn1 VL8)
    {
        this.tag = 0x30;
        this.length = (((((((VL1.buffSize + VL2.buffSize) + VL3.buffSize) + VL4.buffSize) + VL5.buffSize) + VL6.buffSize) + VL7.buffSize) + VL8.buffSize);
        this.value = new byte[(int)this.length];
        int size1 = VL1.buffSize;
        Array.ConstrainedCopy(VL1.getByte(), 0, this.value, 0, size1);
        int to = size1;
        int size2 = VL2.buffSize;
        Array.ConstrainedCopy(VL2.getByte(), 0, this.value, to, size2);
        to = size2 + to;
        int size3 = VL3.buffSize;
        Array.ConstrainedCopy(VL3.getByte(), 0, this.value, to, size3);
        to = size3 + to;
        int size4 = VL4.buffSize;
        Array.ConstrainedCopy(VL4.getByte(), 0, this.value, to, size4);
        to = size4 + to;
        int size5 = VL5.buffSize;
        Array.ConstrainedCopy(VL5.getByte(), 0, this.value, to, size5);
        to = size5 + to;
        int size6 = VL6.buffSize;
        Array.ConstrainedCopy(VL6.getByte(), 0, this.value, to, size6);
        to = size6 + to;
        int size7 = VL7.buffSize;
        Array.ConstrainedCopy(VL7.getByte(), 0, this.value, to, size7);
        to = size7 + to;
        int size8 = VL8.buffSize;
        Array.ConstrainedCopy(VL8.getByte(), 0, this.value, to, size8);
        this.calcSize();
        return true;
    }

    /// <summary>
    /// Seven-child form of the same concatenation.
    /// </summary>
    [return: MarshalAs(UnmanagedType.U1)]
    public bool setSequence(asn1 VL1, asn1 VL2, asn1 VL3, asn1 VL4, asn1 VL5, asn1 VL6, asn1 VL7)
    {
        this.tag = 0x30;
        this.length = ((((((VL1.buffSize + VL2.buffSize) + VL3.buffSize) + VL4.buffSize) + VL5.buffSize) + VL6.buffSize) + VL7.buffSize);
        this.value = new byte[(int)this.length];
        int size1 = VL1.buffSize;
        Array.ConstrainedCopy(VL1.getByte(), 0, this.value, 0, size1);
        int to = size1;
        int size2 = VL2.buffSize;
        Array.ConstrainedCopy(VL2.getByte(), 0, this.value, to, size2);
        to = size2 + to;
        int size3 = VL3.buffSize;
        Array.ConstrainedCopy(VL3.getByte(), 0, this.value, to, size3);
        to = size3 + to;
        int size4 = VL4.buffSize;
        Array.ConstrainedCopy(VL4.getByte(), 0, this.value, to, size4);
        to = size4 + to;
        int size5 = VL5.buffSize;
        Array.ConstrainedCopy(VL5.getByte(), 0, this.value, to, size5);
        to = size5 + to;
        int size6 = VL6.buffSize;
        Array.ConstrainedCopy(VL6.getByte(), 0, this.value, to, size6);
        to = size6 + to;
        int size7 = VL7.buffSize;
        Array.ConstrainedCopy(VL7.getByte(), 0, this.value, to, size7);
        this.calcSize();
        return true;
    }

    /// <summary>
    /// Six-child form of the same concatenation.
    /// </summary>
    [return: MarshalAs(UnmanagedType.U1)]
    public bool setSequence(asn1 VL1, asn1 VL2, asn1 VL3, asn1 VL4, asn1 VL5, asn1 VL6)
    {
        this.tag = 0x30;
        this.length = (((((VL1.buffSize + VL2.buffSize) + VL3.buffSize) + VL4.buffSize) + VL5.buffSize) + VL6.buffSize);
        this.value = new byte[(int)this.length];
        int size1 = VL1.buffSize;
        Array.ConstrainedCopy(VL1.getByte(), 0, this.value, 0, size1);
        int to = size1;
        int size2 = VL2.buffSize;
        Array.ConstrainedCopy(VL2.getByte(), 0, this.value, to, size2);
        to = size2 + to;
        int size3 = VL3.buffSize;
        Array.ConstrainedCopy(VL3.getByte(), 0, this.value, to, size3);
        to = size3 + to;
        int size4 = VL4.buffSize;
        Array.ConstrainedCopy(VL4.getByte(), 0, this.value, to, size4);
        to = size4 + to;
        int size5 = VL5.buffSize;
        Array.ConstrainedCopy(VL5.getByte(), 0, this.value, to, size5);
        to = size5 + to;
        int size6 = VL6.buffSize;
        Array.ConstrainedCopy(VL6.getByte(), 0, this.value, to, size6);
        this.calcSize();
        return true;
    }

    /// <summary>
    /// Five-child form of the same concatenation.
    /// </summary>
    [return: MarshalAs(UnmanagedType.U1)]
    public bool setSequence(asn1 VL1, asn1 VL2, asn1 VL3, asn1 VL4, asn1 VL5)
    {
        this.tag = 0x30;
        this.length = ((((VL1.buffSize + VL2.buffSize) + VL3.buffSize) + VL4.buffSize) + VL5.buffSize);
        this.value = new byte[(int)this.length];
        int size1 = VL1.buffSize;
        Array.ConstrainedCopy(VL1.getByte(), 0, this.value, 0, size1);
        int to = size1;
        int size2 = VL2.buffSize;
        Array.ConstrainedCopy(VL2.getByte(), 0, this.value, to, size2);
        to = size2 + to;
        int size3 = VL3.buffSize;
        Array.ConstrainedCopy(VL3.getByte(), 0, this.value, to, size3);
        to = size3 + to;
        int size4 = VL4.buffSize;
        Array.ConstrainedCopy(VL4.getByte(), 0, this.value, to, size4);
        to = size4 + to;
        int size5 = VL5.buffSize;
        Array.ConstrainedCopy(VL5.getByte(), 0, this.value, to, size5);
        this.calcSize();
        return true;
    }

    /// <summary>
    /// Four-child form of the same concatenation.
    /// </summary>
    [return: MarshalAs(UnmanagedType.U1)]
    public bool setSequence(asn1 VL1, asn1 VL2, asn1 VL3, asn1 VL4)
    {
        this.tag = 0x30;
        this.length = (((VL1.buffSize + VL2.buffSize) + VL3.buffSize) + VL4.buffSize);
        this.value = new byte[(int)this.length];
        int size1 = VL1.buffSize;
        Array.ConstrainedCopy(VL1.getByte(), 0, this.value, 0, size1);
        int to = size1;
        int size2 = VL2.buffSize;
        Array.ConstrainedCopy(VL2.getByte(), 0, this.value, to, size2);
        to = size2 + to;
        int size3 = VL3.buffSize;
        Array.ConstrainedCopy(VL3.getByte(), 0, this.value, to, size3);
        to = size3 + to;
        int size4 = VL4.buffSize;
        Array.ConstrainedCopy(VL4.getByte(), 0, this.value, to, size4);
        this.calcSize();
        return true;
    }

    /// <summary>
    /// Three-child form of the same concatenation.
    /// </summary>
    [return: MarshalAs(UnmanagedType.U1)]
    public bool setSequence(asn1 VL1, asn1 VL2, asn1 VL3)
    {
        this.tag = 0x30;
        this.length = ((VL1.buffSize + VL2.buffSize) + VL3.buffSize);
        this.value = new byte[(int)this.length];
        int size1 = VL1.buffSize;
        Array.ConstrainedCopy(VL1.getByte(), 0, this.value, 0, size1);
        int to = size1;
        int size2 = VL2.buffSize;
        Array.ConstrainedCopy(VL2.getByte(), 0, this.value, to, size2);
        to = size2 + to;
        int size3 = VL3.buffSize;
        Array.ConstrainedCopy(VL3.getByte(), 0, this.value, to, size3);
        this.calcSize();
        return true;
    }

    /// <summary>
    /// With two children no running offset is needed; the second starts right after the first, at
    /// size1.
    /// </summary>
    [return: MarshalAs(UnmanagedType.U1)]
    public bool setSequence(asn1 VL1, asn1 VL2)
    {
        this.tag = 0x30;
        this.length = VL1.buffSize + VL2.buffSize;
        this.value = new byte[(int)this.length];
        int size1 = VL1.buffSize;
        Array.ConstrainedCopy(VL1.getByte(), 0, this.value, 0, size1);
        int size2 = VL2.buffSize;
        Array.ConstrainedCopy(VL2.getByte(), 0, this.value, size1, size2);
        this.calcSize();
        return true;
    }

    /// <summary>
    /// The parent's content is exactly one child encoding. A three-byte child gives 30 03 followed
    /// by those three bytes, five bytes in all.
    /// </summary>
    [return: MarshalAs(UnmanagedType.U1)]
    public bool setSequence(asn1 VL1)
    {
        this.tag = 0x30;
        this.length = VL1.buffSize;
        this.value = new byte[(int)this.length];
        int size1 = VL1.buffSize;
        Array.ConstrainedCopy(VL1.getByte(), 0, this.value, 0, size1);
        this.calcSize();
        return true;
    }

    /// <summary>
    /// Tag 0x31, content copied unchanged.
    /// </summary>
    [return: MarshalAs(UnmanagedType.U1)]
    public bool setSet(byte[] VL)
    {
        this.tag = 0x31;
        this.length = VL.Length;
        this.value = new byte[(int)this.length];
        VL.CopyTo(this.value, 0);
        this.calcSize();
        return true;
    }

    [return: MarshalAs(UnmanagedType.U1)]
    public bool setSet(asn1 VL1, asn1 VL2, asn1 VL3, asn1 VL4, asn1 VL5, asn1 VL6, asn1 VL7, asn1 VL8, asn1 VL9)
    {
        // Same concatenation as setSequence under tag 0x31. The children stay in argument order;
        // their encodings are not reordered here.
        this.tag = 0x31;
        this.length = ((((((((VL1.buffSize + VL2.buffSize) + VL3.buffSize) + VL4.buffSize) + VL5.buffSize) + VL6.buffSize) + VL7.buffSize) + VL8.buffSize) + VL9.buffSize);
        this.value = new byte[(int)this.length];
        int size1 = VL1.buffSize;
        Array.ConstrainedCopy(VL1.getByte(), 0, this.value, 0, size1);
        int to = size1;
        int size2 = VL2.buffSize;
        Array.ConstrainedCopy(VL2.getByte(), 0, this.value, to, size2);
        to = size2 + to;
        int size3 = VL3.buffSize;
        Array.ConstrainedCopy(VL3.getByte(), 0, this.value, to, size3);
        to = size3 + to;
        int size4 = VL4.buffSize;
        Array.ConstrainedCopy(VL4.getByte(), 0, this.value, to, size4);
        to = size4 + to;
        int size5 = VL5.buffSize;
        Array.ConstrainedCopy(VL5.getByte(), 0, this.value, to, size5);
        to = size5 + to;
        int size6 = VL6.buffSize;
        Array.ConstrainedCopy(VL6.getByte(), 0, this.value, to, size6);
        to = size6 + to;
        int size7 = VL7.buffSize;
        Array.ConstrainedCopy(VL7.getByte(), 0, this.value, to, size7);
        to = size7 + to;
        int size8 = VL8.buffSize;
        Array.ConstrainedCopy(VL8.getByte(), 0, this.value, to, size8);
        to = size8 + to;
        int size9 = VL9.buffSize;
        Array.ConstrainedCopy(VL9.getByte(), 0, this.value, to, size9);
        this.calcSize();
        return true;
    }

    [return: MarshalAs(UnmanagedType.U1)]
    public bool setSet(asn1 VL1, asn1 VL2, asn1 VL3, asn1 VL4, asn1 VL5, asn1 VL6, asn1 VL7, asn1 VL8)
    {
        // Eight-child form of the set concatenation.
        this.tag = 0x31;
        this.length = (((((((VL1.buffSize + VL2.buffSize) + VL3.buffSize) + VL4.buffSize) + VL5.buffSize) + VL6.buffSize) + VL7.buffSize) + VL8.buffSize);
        this.value = new byte[(int)this.length];
        int size1 = VL1.buffSize;
        Array.ConstrainedCopy(VL1.getByte(), 0, this.value, 0, size1);
        int to = size1;
        int size2 = VL2.buffSize;
        Array.ConstrainedCopy(VL2.getByte(), 0, this.value, to, size2);
        to = size2 + to;
        int size3 = VL3.buffSize;
        Array.ConstrainedCopy(VL3.getByte(), 0, this.value, to, size3);
        to = size3 + to;
        int size4 = VL4.buffSize;
        Array.ConstrainedCopy(VL4.getByte(), 0, this.value, to, size4);
        to = size4 + to;
        int size5 = VL5.buffSize;
        Array.ConstrainedCopy(VL5.getByte(), 0, this.value, to, size5);
        to = size5 + to;
        int size6 = VL6.buffSize;
        Array.ConstrainedCopy(VL6.getByte(), 0, this.value, to, size6);
        to = size6 + to;
        int size7 = VL7.buffSize;
        Array.ConstrainedCopy(VL7.getByte(), 0, this.value, to, size7);
        to = size7 + to;
        int size8 = VL8.buffSize;
        Array.ConstrainedCopy(VL8.getByte(), 0, this.value, to, size8);
        this.calcSize();
        return true;
    }

    [return: MarshalAs(UnmanagedType.U1)]
    public bool setSet(asn1 VL1, asn1 VL2, asn1 VL3, asn1 VL4, asn1 VL5, asn1 VL6, asn1 VL7)
    {
        // Seven-child form of the set concatenation.
        this.tag = 0x31;
        this.length = ((((((VL1.buffSize + VL2.buffSize) + VL3.buffSize) + VL4.buffSize) + VL5.buffSize) + VL6.buffSize) + VL7.buffSize);
        this.value = new byte[(int)this.length];
        int size1 = VL1.buffSize;
        Array.ConstrainedCopy(VL1.getByte(), 0, this.value, 0, size1);
        int to = size1;
        int size2 = VL2.buffSize;
        Array.ConstrainedCopy(VL2.getByte(), 0, this.value, to, size2);
        to = size2 + to;
        int size3 = VL3.buffSize;
        Array.ConstrainedCopy(VL3.getByte(), 0, this.value, to, size3);
        to = size3 + to;
        int size4 = VL4.buffSize;
        Array.ConstrainedCopy(VL4.getByte(), 0, this.value, to, size4);
        to = size4 + to;
        int size5 = VL5.buffSize;
        Array.ConstrainedCopy(VL5.getByte(), 0, this.value, to, size5);
        to = size5 + to;
        int size6 = VL6.buffSize;
        Array.ConstrainedCopy(VL6.getByte(), 0, this.value, to, size6);
        to = size6 + to;
        int size7 = VL7.buffSize;
        Array.ConstrainedCopy(VL7.getByte(), 0, this.value, to, size7);
        this.calcSize();
        return true;
    }

    [return: MarshalAs(UnmanagedType.U1)]
    public bool setSet(asn1 VL1, asn1 VL2, asn1 VL3, asn1 VL4, asn1 VL5, asn1 VL6)
    {
        // Six-child form of the set concatenation.
        this.tag = 0x31;
        this.length = (((((VL1.buffSize + VL2.buffSize) + VL3.buffSize) + VL4.buffSize) + VL5.buffSize) + VL6.buffSize);
        this.value = new byte[(int)this.length];
        int size1 = VL1.buffSize;
        Array.ConstrainedCopy(VL1.getByte(), 0, this.value, 0, size1);
        int to = size1;
        int size2 = VL2.buffSize;
        Array.ConstrainedCopy(VL2.getByte(), 0, this.value, to, size2);
        to = size2 + to;
        int size3 = VL3.buffSize;
        Array.ConstrainedCopy(VL3.getByte(), 0, this.value, to, size3);
        to = size3 + to;
        int size4 = VL4.buffSize;
        Array.ConstrainedCopy(VL4.getByte(), 0, this.value, to, size4);
        to = size4 + to;
        int size5 = VL5.buffSize;
        Array.ConstrainedCopy(VL5.getByte(), 0, this.value, to, size5);
        to = size5 + to;
        int size6 = VL6.buffSize;
        Array.ConstrainedCopy(VL6.getByte(), 0, this.value, to, size6);
        this.calcSize();
        return true;
    }

    [return: MarshalAs(UnmanagedType.U1)]
    public bool setSet(asn1 VL1, asn1 VL2, asn1 VL3, asn1 VL4, asn1 VL5)
    {
        // Five-child form of the set concatenation.
        this.tag = 0x31;
        this.length = ((((VL1.buffSize + VL2.buffSize) + VL3.buffSize) + VL4.buffSize) + VL5.buffSize);
        this.value = new byte[(int)this.length];
        int size1 = VL1.buffSize;
        Array.ConstrainedCopy(VL1.getByte(), 0, this.value, 0, size1);
        int to = size1;
        int size2 = VL2.buffSize;
        Array.ConstrainedCopy(VL2.getByte(), 0, this.value, to, size2);
        to = size2 + to;
        int size3 = VL3.buffSize;
        Array.ConstrainedCopy(VL3.getByte(), 0, this.value, to, size3);
        to = size3 + to;
        int size4 = VL4.buffSize;
        Array.ConstrainedCopy(VL4.getByte(), 0, this.value, to, size4);
        to = size4 + to;
        int size5 = VL5.buffSize;
        Array.ConstrainedCopy(VL5.getByte(), 0, this.value, to, size5);
        this.calcSize();
        return true;
    }

    [return: MarshalAs(UnmanagedType.U1)]
    public bool setSet(asn1 VL1, asn1 VL2, asn1 VL3, asn1 VL4)
    {
        // Four-child form of the set concatenation.
        this.tag = 0x31;
        this.length = (((VL1.buffSize + VL2.buffSize) + VL3.buffSize) + VL4.buffSize);
        this.value = new byte[(int)this.length];
        int size1 = VL1.buffSize;
        Array.ConstrainedCopy(VL1.getByte(), 0, this.value, 0, size1);
        int to = size1;
        int size2 = VL2.buffSize;
        Array.ConstrainedCopy(VL2.getByte(), 0, this.value, to, size2);
        to = size2 + to;
        int size3 = VL3.buffSize;
        Array.ConstrainedCopy(VL3.getByte(), 0, this.value, to, size3);
        to = size3 + to;
        int size4 = VL4.buffSize;
        Array.ConstrainedCopy(VL4.getByte(), 0, this.value, to, size4);
        this.calcSize();
        return true;
    }

    [return: MarshalAs(UnmanagedType.U1)]
    public bool setSet(asn1 VL1, asn1 VL2, asn1 VL3)
    {
        // Three-child form of the set concatenation.
        this.tag = 0x31;
        this.length = ((VL1.buffSize + VL2.buffSize) + VL3.buffSize);
        this.value = new byte[(int)this.length];
        int size1 = VL1.buffSize;
        Array.ConstrainedCopy(VL1.getByte(), 0, this.value, 0, size1);
        int to = size1;
        int size2 = VL2.buffSize;
        Array.ConstrainedCopy(VL2.getByte(), 0, this.value, to, size2);
        to = size2 + to;
        int size3 = VL3.buffSize;
        Array.ConstrainedCopy(VL3.getByte(), 0, this.value, to, size3);
        this.calcSize();
        return true;
    }

    [return: MarshalAs(UnmanagedType.U1)]
    public bool setSet(asn1 VL1, asn1 VL2)
    {
        // Two-child form; the second child starts at size1.
        this.tag = 0x31;
        this.length = VL1.buffSize + VL2.buffSize;
        this.value = new byte[(int)this.length];
        int size1 = VL1.buffSize;
        Array.ConstrainedCopy(VL1.getByte(), 0, this.value, 0, size1);
        int size2 = VL2.buffSize;
        Array.ConstrainedCopy(VL2.getByte(), 0, this.value, size1, size2);
        this.calcSize();
        return true;
    }

    [return: MarshalAs(UnmanagedType.U1)]
    public bool setSet(asn1 VL1)
    {
        // One child, whose whole encoding becomes the set's content.
        this.tag = 0x31;
        this.length = VL1.buffSize;
        this.value = new byte[(int)this.length];
        int size1 = VL1.buffSize;
        Array.ConstrainedCopy(VL1.getByte(), 0, this.value, 0, size1);
        this.calcSize();
        return true;
    }

    /// <summary>
    /// This overload uses 0x80, the primitive context-specific tag [0], the same as setCS80, while
    /// the child overloads use 0xA0.
    /// </summary>
    [return: MarshalAs(UnmanagedType.U1)]
    public bool setChoice(byte[] VL)
    {
        this.tag = 0x80;
        this.length = VL.Length;
        this.value = new byte[(int)this.length];
        VL.CopyTo(this.value, 0);
        this.calcSize();
        return true;
    }

    /// <summary>
    /// Same layout as setSequence, with tag 0xA0, the context-specific constructed tag [0],
    /// wrapping the child encodings.
    /// </summary>
    [return: MarshalAs(UnmanagedType.U1)]
    public bool setChoice(asn1 VL1, asn1 VL2, asn1 VL3, asn1 VL4, asn1 VL5, asn1 VL6, asn1 VL7, asn1 VL8, asn1 VL9)
    {
        this.tag = 0xA0;
        this.length = ((((((((VL1.buffSize + VL2.buffSize) + VL3.buffSize) + VL4.buffSize) + VL5.buffSize) + VL6.buffSize) + VL7.buffSize) + VL8.buffSize) + VL9.buffSize);
        this.value = new byte[(int)this.length];
        int size1 = VL1.buffSize;
        Array.ConstrainedCopy(VL1.getByte(), 0, this.value, 0, size1);
        int to = size1;
        int size2 = VL2.buffSize;
        Array.ConstrainedCopy(VL2.getByte(), 0, this.value, to, size2);
        to = size2 + to;
        int size3 = VL3.buffSize;
        Array.ConstrainedCopy(VL3.getByte(), 0, this.value, to, size3);
        to = size3 + to;
        int size4 = VL4.buffSize;
        Array.ConstrainedCopy(VL4.getByte(), 0, this.value, to, size4);
        to = size4 + to;
        int size5 = VL5.buffSize;
        Array.ConstrainedCopy(VL5.getByte(), 0, this.value, to, size5);
        to = size5 + to;
        int size6 = VL6.buffSize;
        Array.ConstrainedCopy(VL6.getByte(), 0, this.value, to, size6);
        to = size6 + to;
        int size7 = VL7.buffSize;
        Array.ConstrainedCopy(VL7.getByte(), 0, this.value, to, size7);
        to = size7 + to;
        int size8 = VL8.buffSize;
        Array.ConstrainedCopy(VL8.getByte(), 0, this.value, to, size8);
        to = size8 + to;
        int size9 = VL9.buffSize;
        Array.ConstrainedCopy(VL9.getByte(), 0, this.value, to, size9);
        this.calcSize();
        return true;
    }

    [return: MarshalAs(UnmanagedType.U1)]
    public bool setChoice(asn1 VL1, asn1 VL2, asn1 VL3, asn1 VL4, asn1 VL5, asn1 VL6, asn1 VL7, asn1 VL8)
    {
        // Eight-child form under 0xA0.
        this.tag = 0xA0;
        this.length = (((((((VL1.buffSize + VL2.buffSize) + VL3.buffSize) + VL4.buffSize) + VL5.buffSize) + VL6.buffSize) + VL7.buffSize) + VL8.buffSize);
        this.value = new byte[(int)this.length];
        int size1 = VL1.buffSize;
        Array.ConstrainedCopy(VL1.getByte(), 0, this.value, 0, size1);
        int to = size1;
        int size2 = VL2.buffSize;
        Array.ConstrainedCopy(VL2.getByte(), 0, this.value, to, size2);
        to = size2 + to;
        int size3 = VL3.buffSize;
        Array.ConstrainedCopy(VL3.getByte(), 0, this.value, to, size3);
        to = size3 + to;
        int size4 = VL4.buffSize;
        Array.ConstrainedCopy(VL4.getByte(), 0, this.value, to, size4);
        to = size4 + to;
        int size5 = VL5.buffSize;
        Array.ConstrainedCopy(VL5.getByte(), 0, this.value, to, size5);
        to = size5 + to;
        int size6 = VL6.buffSize;
        Array.ConstrainedCopy(VL6.getByte(), 0, this.value, to, size6);
        to = size6 + to;
        int size7 = VL7.buffSize;
        Array.ConstrainedCopy(VL7.getByte(), 0, this.value, to, size7);
        to = size7 + to;
        int size8 = VL8.buffSize;
        Array.ConstrainedCopy(VL8.getByte(), 0, this.value, to, size8);
        this.calcSize();
        return true;
    }

    [return: MarshalAs(UnmanagedType.U1)]
    public bool setChoice(asn1 VL1, asn1 VL2, asn1 VL3, asn1 VL4, asn1 VL5, asn1 VL6, asn1 VL7)
    {
        // Seven-child form under 0xA0.
        this.tag = 0xA0;
        this.length = ((((((VL1.buffSize + VL2.buffSize) + VL3.buffSize) + VL4.buffSize) + VL5.buffSize) + VL6.buffSize) + VL7.buffSize);
        this.value = new byte[(int)this.length];
        int size1 = VL1.buffSize;
        Array.ConstrainedCopy(VL1.getByte(), 0, this.value, 0, size1);
        int to = size1;
        int size2 = VL2.buffSize;
        Array.ConstrainedCopy(VL2.getByte(), 0, this.value, to, size2);
        to = size2 + to;
        int size3 = VL3.buffSize;
        Array.ConstrainedCopy(VL3.getByte(), 0, this.value, to, size3);
        to = size3 + to;
        int size4 = VL4.buffSize;
        Array.ConstrainedCopy(VL4.getByte(), 0, this.value, to, size4);
        to = size4 + to;
        int size5 = VL5.buffSize;
        Array.ConstrainedCopy(VL5.getByte(), 0, this.value, to, size5);
        to = size5 + to;
        int size6 = VL6.buffSize;
        Array.ConstrainedCopy(VL6.getByte(), 0, this.value, to, size6);
        to = size6 + to;
        int size7 = VL7.buffSize;
        Array.ConstrainedCopy(VL7.getByte(), 0, this.value, to, size7);
        this.calcSize();
        return true;
    }

    [return: MarshalAs(UnmanagedType.U1)]
    public bool setChoice(asn1 VL1, asn1 VL2, asn1 VL3, asn1 VL4, asn1 VL5, asn1 VL6)
    {
        // Six-child form under 0xA0.
        this.tag = 0xA0;
        this.length = (((((VL1.buffSize + VL2.buffSize) + VL3.buffSize) + VL4.buffSize) + VL5.buffSize) + VL6.buffSize);
        this.value = new byte[(int)this.length];
        int size1 = VL1.buffSize;
        Array.ConstrainedCopy(VL1.getByte(), 0, this.value, 0, size1);
        int to = size1;
        int size2 = VL2.buffSize;
        Array.ConstrainedCopy(VL2.getByte(), 0, this.value, to, size2);
        to = size2 + to;
        int size3 = VL3.buffSize;
        Array.ConstrainedCopy(VL3.getByte(), 0, this.value, to, size3);
        to = size3 + to;
        int size4 = VL4.buffSize;
        Array.ConstrainedCopy(VL4.getByte(), 0, this.value, to, size4);
        to = size4 + to;
        int size5 = VL5.buffSize;
        Array.ConstrainedCopy(VL5.getByte(), 0, this.value, to, size5);
        to = size5 + to;
        int size6 = VL6.buffSize;
        Array.ConstrainedCopy(VL6.getByte(), 0, this.value, to, size6);
        this.calcSize();
        return true;
    }

    [return: MarshalAs(UnmanagedType.U1)]
    public bool setChoice(asn1 VL1, asn1 VL2, asn1 VL3, asn1 VL4, asn1 VL5)
    {
        // Five-child form under 0xA0.
        this.tag = 0xA0;
        this.length = ((((VL1.buffSize + VL2.buffSize) + VL3.buffSize) + VL4.buffSize) + VL5.buffSize);
        this.value = new byte[(int)this.length];
        int size1 = VL1.buffSize;
        Array.ConstrainedCopy(VL1.getByte(), 0, this.value, 0, size1);
        int to = size1;
        int size2 = VL2.buffSize;
        Array.ConstrainedCopy(VL2.getByte(), 0, this.value, to, size2);
        to = size2 + to;
        int size3 = VL3.buffSize;
        Array.ConstrainedCopy(VL3.getByte(), 0, this.value, to, size3);
        to = size3 + to;
        int size4 = VL4.buffSize;
        Array.ConstrainedCopy(VL4.getByte(), 0, this.value, to, size4);
        to = size4 + to;
        int size5 = VL5.buffSize;
        Array.ConstrainedCopy(VL5.getByte(), 0, this.value, to, size5);
        this.calcSize();
        return true;
    }

    [return: MarshalAs(UnmanagedType.U1)]
    public bool setChoice(asn1 VL1, asn1 VL2, asn1 VL3, asn1 VL4)
    {
        // Four-child form under 0xA0.
        this.tag = 0xA0;
        this.length = (((VL1.buffSize + VL2.buffSize) + VL3.buffSize) + VL4.buffSize);
        this.value = new byte[(int)this.length];
        int size1 = VL1.buffSize;
        Array.ConstrainedCopy(VL1.getByte(), 0, this.value, 0, size1);
        int to = size1;
        int size2 = VL2.buffSize;
        Array.ConstrainedCopy(VL2.getByte(), 0, this.value, to, size2);
        to = size2 + to;
        int size3 = VL3.buffSize;
        Array.ConstrainedCopy(VL3.getByte(), 0, this.value, to, size3);
        to = size3 + to;
        int size4 = VL4.buffSize;
        Array.ConstrainedCopy(VL4.getByte(), 0, this.value, to, size4);
        this.calcSize();
        return true;
    }

    [return: MarshalAs(UnmanagedType.U1)]
    public bool setChoice(asn1 VL1, asn1 VL2, asn1 VL3)
    {
        // Three-child form under 0xA0.
        this.tag = 0xA0;
        this.length = ((VL1.buffSize + VL2.buffSize) + VL3.buffSize);
        this.value = new byte[(int)this.length];
        int size1 = VL1.buffSize;
        Array.ConstrainedCopy(VL1.getByte(), 0, this.value, 0, size1);
        int to = size1;
        int size2 = VL2.buffSize;
        Array.ConstrainedCopy(VL2.getByte(), 0, this.value, to, size2);
        to = size2 + to;
        int size3 = VL3.buffSize;
        Array.ConstrainedCopy(VL3.getByte(), 0, this.value, to, size3);
        this.calcSize();
        return true;
    }

    [return: MarshalAs(UnmanagedType.U1)]
    public bool setChoice(asn1 VL1, asn1 VL2)
    {
        // Two-child form under 0xA0; the second child starts at size1.
        this.tag = 0xA0;
        this.length = VL1.buffSize + VL2.buffSize;
        this.value = new byte[(int)this.length];
        int size1 = VL1.buffSize;
        Array.ConstrainedCopy(VL1.getByte(), 0, this.value, 0, size1);
        int size2 = VL2.buffSize;
        Array.ConstrainedCopy(VL2.getByte(), 0, this.value, size1, size2);
        this.calcSize();
        return true;
    }

    [return: MarshalAs(UnmanagedType.U1)]
    public bool setChoice(asn1 VL1)
    {
        // One child; the result is A0, the length header and that child's encoding.
        this.tag = 0xA0;
        this.length = VL1.buffSize;
        this.value = new byte[(int)this.length];
        int size1 = VL1.buffSize;
        Array.ConstrainedCopy(VL1.getByte(), 0, this.value, 0, size1);
        this.calcSize();
        return true;
    }

    /// <summary>
    /// The setCS8x methods give context-specific primitive tags; 0x80 is [0]. Content is copied
    /// unchanged.
    /// </summary>
    [return: MarshalAs(UnmanagedType.U1)]
    public bool setCS80(byte[] VL)
    {
        this.tag = 0x80;
        this.length = VL.Length;
        this.value = new byte[(int)this.length];
        VL.CopyTo(this.value, 0);
        this.calcSize();
        return true;
    }

    [return: MarshalAs(UnmanagedType.U1)]
    public bool setCS81(byte[] VL)
    {
        // 0x81 is context-specific primitive [1].
        this.tag = 0x81;
        this.length = VL.Length;
        this.value = new byte[(int)this.length];
        VL.CopyTo(this.value, 0);
        this.calcSize();
        return true;
    }

    /// <summary>
    /// Encodes dotted text such as "1.2.840" into OID content bytes. At least two arcs are needed,
    /// or indexing arcs throws. An arc that is not a number makes Convert throw, and nothing
    /// here catches that.
    /// </summary>
    [return: MarshalAs(UnmanagedType.U1)]
    public bool setCS82(byte[] VL)
    {
        // 130 is 0x82, context-specific primitive [2].
        this.tag = 130;
        this.length = VL.Length;
        this.value = new byte[(int)this.length];
        VL.CopyTo(this.value, 0);
        this.calcSize();
        return true;
    }

    [return: MarshalAs(UnmanagedType.U1)]
    public bool setCS83(byte[] VL)
    {
        // 0x83 is context-specific primitive [3].
        this.tag = 0x83;
        // octets counts the base-128 digits of the arc. 840 divides once to 6, so octets is 2.
        this.length = VL.Length;
        this.value = new byte[(int)this.length];
        VL.CopyTo(this.value, 0);
        this.calcSize();
        return true;
    }

    [return: MarshalAs(UnmanagedType.U1)]
    public bool setCS84(byte[] VL)
    {
        // 0x84 is context-specific primitive [4].
        this.tag = 0x84;
        this.length = VL.Length;
        this.value = new byte[(int)this.length];
        VL.CopyTo(this.value, 0);
        this.calcSize();
        return true;
    }

    [return: MarshalAs(UnmanagedType.U1)]
    public bool setCS85(byte[] VL)
    {
        // 0x85 is context-specific primitive [5].
        this.tag = 0x85;
        this.length = VL.Length;
        this.value = new byte[(int)this.length];
        VL.CopyTo(this.value, 0);
        this.calcSize();
        return true;
    }

    /// <summary>
    /// to is the number of bytes written, so only that prefix of encoded is kept.
    /// </summary>
    [return: MarshalAs(UnmanagedType.U1)]
    public bool setCS86(byte[] VL)
    {
        // 0x86 is context-specific primitive [6].
        this.tag = 0x86;
        this.length = VL.Length;
        this.value = new byte[(int)this.length];
        VL.CopyTo(this.value, 0);
        this.calcSize();
        return true;
    }

    /// <summary>
    /// 160 is 0xA0, context-specific constructed [0], taking content the caller has already built.
    /// </summary>
    [return: MarshalAs(UnmanagedType.U1)]
    public bool setCSA0(byte[] VL)
    {
        this.tag = 160;
        this.length = VL.Length;
        this.value = new byte[(int)this.length];
        VL.CopyTo(this.value, 0);
        this.calcSize();
        return true;
    }

    [return: MarshalAs(UnmanagedType.U1)]
    public unsafe bool setCSA0(asn1 VL1)
    {
        // Reads from the pointer that VL1.getChar returns instead of from getByte. The count is
        // VL1.buffSize, so that pointer must cover at least that many bytes.
        byte* chr = VL1.getChar();
        this.tag = 160;
        this.length = VL1.buffSize;
        this.value = new byte[(int)this.length];
        for (int i = 0; i < VL1.buffSize; i++)
        {
            this.value[i] = chr[i];
        }
        this.calcSize();
        return true;
    }

    [return: MarshalAs(UnmanagedType.U1)]
    public bool setCSA1(byte[] VL)
    {
        // 0xA1 to 0xA6 in the following methods are context-specific constructed tags [1] to [6],
        // each with content copied unchanged.
        this.tag = 0xa1;
        this.length = VL.Length;
        this.value = new byte[(int)this.length];
        VL.CopyTo(this.value, 0);
        this.calcSize();
        return true;
    }

    [return: MarshalAs(UnmanagedType.U1)]
    public bool setCSA2(byte[] VL)
    {
        this.tag = 0xa2;
        this.length = VL.Length;
        this.value = new byte[(int)this.length];
        VL.CopyTo(this.value, 0);
        this.calcSize();
        return true;
    }

    [return: MarshalAs(UnmanagedType.U1)]
    public bool setCSA3(byte[] VL)
    {
        this.tag = 0xa3;
        this.length = VL.Length;
        this.value = new byte[(int)this.length];
        VL.CopyTo(this.value, 0);
        this.calcSize();
        return true;
    }

    [return: MarshalAs(UnmanagedType.U1)]
    public bool setCSA4(byte[] VL)
    {
        this.tag = 0xa4;
        this.length = VL.Length;
        this.value = new byte[(int)this.length];
        VL.CopyTo(this.value, 0);
        this.calcSize();
        return true;
    }

    [return: MarshalAs(UnmanagedType.U1)]
    public bool setCSA5(byte[] VL)
    {
        this.tag = 0xa5;
        this.length = VL.Length;
        this.value = new byte[(int)this.length];
        VL.CopyTo(this.value, 0);
        this.calcSize();
        return true;
    }

    [return: MarshalAs(UnmanagedType.U1)]
    public bool setCSA6(byte[] VL)
    {
        this.tag = 0xa6;
        this.length = VL.Length;
        this.value = new byte[(int)this.length];
        VL.CopyTo(this.value, 0);
        this.calcSize();
        return true;
    }

    [return: MarshalAs(UnmanagedType.U1)]
    public bool setHEXA(string VL)
    {
        // Takes apart one encoding from the bytes that Module1.hex2byte returns. data needs at
        // least two bytes, or data[1] throws.
        byte[] data = Module1.hex2byte(VL);
        byte lenByte = data[1];
        // 0x80 is the indefinite-length form. The content is every byte after the two header
        // bytes, with no end-of-contents bytes removed.
        if (lenByte.Equals((byte)0x80))
        {
            this.tag = data[0];
            this.length = data.Length - 2;
            int count = (int)this.length;
            this.value = new byte[count];
            Array.ConstrainedCopy(data, 2, this.value, 0, count);
        }
        else
        {
            int offset;
            long len;
            // Only one tag byte is read, so the length header is always expected at index 1.
            this.tag = data[0];
            lenByte = data[1];
            // Long form: the low 7 bits count the length bytes that follow, most significant
            // first. 82 01 2C gives two bytes, a length of 0x012C = 300, and content starting at
            // offset 4.
            if ((lenByte & 0x80) != 0)
            {
                len = 0L;
                for (offset = 0; offset < (lenByte & 0x7f); offset++)
                {
                    // The check after each step keeps len no larger than the data, so the next
                    // multiply by 256 cannot overflow a long. A length byte past the end of data
                    // throws IndexOutOfRangeException.
                    len = data[offset + 2] + (len * 0x100L);
                    checkLength(len, 0, data.Length);
                }
                this.length = len;
                offset = (data[1] & 0x7f) + 2;
            }
            else
            {
                // Short form: the byte is the length itself, so 05 means five content bytes
                // starting at offset 2.
                this.length = lenByte;
                offset = 2;
            }
            // The content must fit in what is left after the header; bytes after the content are
            // ignored. A failure throws ArgumentException, so these parsing setters never return
            // false.
            checkLength(this.length, offset, data.Length);
            int count = (int)this.length;
            this.value = new byte[count];
            Array.ConstrainedCopy(data, offset, this.value, 0, count);
        }
        this.calcSize();
        return true;
    }

    [return: MarshalAs(UnmanagedType.U1)]
    public bool setBASE64(string VL)
    {
        // Same parsing as setHEXA, over the bytes that Module1.base642byte returns.
        byte[] data = Module1.base642byte(VL);
        byte lenByte = data[1];
        if (lenByte.Equals((byte)0x80))
        {
            this.tag = data[0];
            this.length = data.Length - 2;
            int count = (int)this.length;
            this.value = new byte[count];
            Array.ConstrainedCopy(data, 2, this.value, 0, count);
        }
        else
        {
            int offset;
            long len;
            this.tag = data[0];
            lenByte = data[1];
            if ((lenByte & 0x80) != 0)
            {
                len = 0L;
                for (offset = 0; offset < (lenByte & 0x7f); offset++)
                {
                    len = data[offset + 2] + (len * 0x100L);
                    // Each partial length is checked against the whole data, which bounds it
                    // before the next byte is shifted in.
                    checkLength(len, 0, data.Length);
                }
                this.length = len;
                offset = (data[1] & 0x7f) + 2;
            }
            else
            {
                this.length = lenByte;
                offset = 2;
            }
            // Content is taken from offset through offset + length; anything after it is not used.
            checkLength(this.length, offset, data.Length);
            int count = (int)this.length;
            this.value = new byte[count];
            Array.ConstrainedCopy(data, offset, this.value, 0, count);
        }
        this.calcSize();
        return true;
    }

    [return: MarshalAs(UnmanagedType.U1)]
    public bool setFILE(string VL)
    {
        // Same parsing as setHEXA, over the bytes that Module1.file2byte returns.
        byte[] data = Module1.file2byte(VL);
        byte lenByte = data[1];
        if (lenByte.Equals((byte)0x80))
        {
            this.tag = data[0];
            this.length = data.Length - 2;
            int count = (int)this.length;
            this.value = new byte[count];
            Array.ConstrainedCopy(data, 2, this.value, 0, count);
        }
        else
        {
            int offset;
            long len;
            this.tag = data[0];
            lenByte = data[1];
            if ((lenByte & 0x80) != 0)
            {
                len = 0L;
                for (offset = 0; offset < (lenByte & 0x7f); offset++)
                {
                    len = data[offset + 2] + (len * 0x100L);
                    checkLength(len, 0, data.Length);
                }
                this.length = len;
                offset = (data[1] & 0x7f) + 2;
            }
            else
            {
                this.length = lenByte;
                offset = 2;
            }
            checkLength(this.length, offset, data.Length);
            int count = (int)this.length;
            this.value = new byte[count];
            Array.ConstrainedCopy(data, offset, this.value, 0, count);
        }
        this.calcSize();
        return true;
    }

    [return: MarshalAs(UnmanagedType.U1)]
    public bool setChar(byte[] VL)
    {
        // The tag is set before any length check. If a later step throws, the new tag stays with
        // the old length and value.
        this.tag = VL[0];
        byte lenByte = VL[1];
        if (lenByte.Equals((byte)0x80))
        {
            this.length = VL.Length - 2;
            int count = (int)this.length;
            this.value = new byte[count];
            Array.ConstrainedCopy(VL, 2, this.value, 0, count);
        }
        else
        {
            int offset;
            long len;
            lenByte = VL[1];
            if ((lenByte & 0x80) != 0)
            {
                len = 0L;
                for (offset = 0; offset < (lenByte & 0x7f); offset++)
                {
                    len = VL[offset + 2] + (len * 0x100L);
                    checkLength(len, 0, VL.Length);
                }
                this.length = len;
                offset = (VL[1] & 0x7f) + 2;
            }
            else
            {
                this.length = lenByte;
                offset = 2;
            }
            // Same rule as in the other parsing setters: the stated length must fit in VL after
            // the header.
            checkLength(this.length, offset, VL.Length);
            int count = (int)this.length;
            this.value = new byte[count];
            Array.ConstrainedCopy(VL, offset, this.value, 0, count);
        }
        this.calcSize();
        return true;
    }

    /// <summary>
    /// Returns the size calcSize last stored. It is 0 before any setter, and after Dispose when the
    /// unmanaged buffer was freed.
    /// </summary>
    public long getSize()
    {
        return (long)this.buffSize;
    }

    public byte[] getByte()
    {
        int n;
        byte[] encoded;
        // Short form when the length is below 128: tag, one length byte, content. Length 5 gives a
        // seven-byte array.
        if (this.length < 0x80L)
        {
            int size = (int)(this.length + 2L);
            this.buffSize = size;
            encoded = new byte[size];
            encoded[0] = this.tag;
            encoded[1] = (byte)this.length;
            for (n = 0; n < this.length; n++)
            {
                encoded[n + 2] = this.value[n];
            }
        }
        else if (this.length == 0L)
        {
            this.buffSize = 2;
            encoded = new byte[2];
            encoded[0] = this.tag;
            encoded[1] = 0;
        }
        else
        {
            int left;
            // n is a working copy of the length, because the division loop below uses it up.
            n = (int)this.length;
            // octets counts the length bytes by dividing by 256 until the value is below 256. For a
            // length of 300, one division leaves 1, so octets is 2.
            int octets = 1;
            if (n >= 0x100)
            {
                do
                {
                    n /= 0x100;
                    octets++;
                }
                while (n >= 0x100);
            }
            // The total is the tag byte, the count byte, octets length bytes and the content. A
            // 300-byte value gives 1 + 1 + 2 + 300 = 304.
            this.buffSize = (int)((octets + this.length) + 2L);
            encoded = new byte[this.buffSize];
            encoded[0] = this.tag;
            // The first length byte is 0x80 plus the number of length bytes; 300 needs two, giving
            // 0x82.
            encoded[1] = (byte)(((byte)octets) | 0x80);
            int to = 2;
            if (0 < octets)
            {
                // shift starts at the highest length byte: 8 when octets is 2.
                int shift = (octets * 8) - 8;
                for (left = octets; left > 0; left--)
                {
                    // For 300, 300 >> 8 is 01 and 300 >> 0 cast to a byte is 2C, so the header is
                    // tag 82 01 2C.
                    encoded[to] = (byte)(this.length >> (shift));
                    to++;
                    shift -= 8;
                }
            }
            // Content follows the header, starting at offset 2 + octets.
            for (n = 0; n < this.length; n++)
            {
                encoded[to] = this.value[n];
                to++;
            }
        }
        return encoded;
    }

    /// <summary>
    /// Computes the same size as getByte without building the array. The two must agree, because
    /// parents size their content from buffSize and copy that many bytes from getByte.
    /// </summary>
    private void calcSize()
    {
        long length = this.length;
        // Short form: 127 gives 129. At 128 the long form applies, with header tag 81 80 and size
        // 131.
        if (length < 0x80L)
        {
            this.buffSize = (int)(length + 2L);
        }
        else if (length == 0L)
        {
            this.buffSize = 2;
        }
        else
        {
            // For a length of 200 no division happens and octets stays 1. The size is then 1 + 200 +
            // 2 = 203, with header bytes tag, 0x81, 0xC8.
            int rest = (int)length;
            int octets = 1;
            if (rest >= 0x100)
            {
                do
                {
                    rest /= 0x100;
                    octets++;
                }
                while (rest >= 0x100);
            }
            this.buffSize = (int)((octets + length) + 2L);
        }
    }

    /// <summary>
    /// Rejects a negative length and any length longer than the bytes left after offset. With 10
    /// bytes available and offset 4, a length of 7 throws because only 6 remain.
    /// </summary>
    private static void checkLength(long length, int offset, int available)
    {
        if (length < 0L || length > (long)available - offset)
        {
            throw new ArgumentException("Encoded length exceeds the available data.");
        }
    }

    /// <summary>
    /// Buffers are released only when called from Dispose(); with disposing false nothing is done
    /// here.
    /// </summary>
    protected virtual void Dispose([MarshalAs(UnmanagedType.U1)] bool disposing)
    {
        if (disposing)
        {
            this.ReleaseBuffers();
        }
    }

    public void Dispose()
    {
        // Releases the buffers, then tells the garbage collector that finalization is no longer
        // needed.
        this.Dispose(true);
        GC.SuppressFinalize(this);
    }
}
