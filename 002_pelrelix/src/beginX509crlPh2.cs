/*
 * Builds, signs and writes an X.509 certificate revocation list from a stream of parsed items,
 * using issuer and certificate records kept in fileManagement. issueCrl runs four steps in order:
 * getIssuer finds the issuer and loads its name and key; makeCertRevoList encodes the signed part
 * through makeBasic and its helpers, then signs its hash; getOutput takes the file name; and
 * outCertRevoList writes the bytes. All helpers move one shared cursor on imCrl, each stepping
 * over its own items, so the order of items in the input decides what is read and in what order it
 * is encoded. Fields carry state from step to step: the issuer's number, name and key, the chosen
 * hash, and thisUpdate, which makeSubject needs to pick revoked entries. Entries staged in fds are
 * committed with stackWrite only when every step succeeds, and are dropped with stackCancel
 * otherwise.
 */
using System;
using System.Runtime.InteropServices;

/// <summary>
/// Owns the asn1 objects and the key that a run creates. They are released at the end of issueCrl,
/// and again through Dispose, which finds them already null after a completed run.
/// </summary>
class beginX509crlPh2 : IDisposable
{
    /// <summary>
    /// Hash selector set by makeSignatureAlgorithm, 1 to 5 for the names SHA-1, SHA-256, SHA-384,
    /// SHA-224 and SHA-512. makeCertRevoList branches on it. It stays 0 when no signatureAlgorithm
    /// item is read.
    /// </summary>
    int valueSignatureAlgorithm;

    /// <summary>
    /// AlgorithmIdentifier built in makeBasic. It is copied into the signed part and used again as
    /// the second element of the outer sequence, so both copies come from the same bytes.
    /// </summary>
    asn1 asn1SignatureAlgorithm;
    /// <summary>
    /// Record number of the issuing authority, read from the issuer item. It keys every issuer
    /// lookup in fds, and makeSubject compares each certificate's is field against it.
    /// </summary>
    long issuerNumber;
    /// <summary>
    /// Encoded issuer name from fds.getSubject. makeBasic copies it into the signed part, and
    /// makeIssuerSubject wraps it for the authority key identifier.
    /// </summary>
    asn1 asn1Issuer;
    /// <summary>
    /// Signing key built in getIssuer from the issuer's stored parameters. makeCertRevoList signs
    /// the hash with it.
    /// </summary>
    privatekey issuerKey;
    /// <summary>
    /// Revoked-certificates sequence filled by makeSubject. When no record qualifies it stays
    /// empty, and makeBasic then leaves it out of the signed part.
    /// </summary>
    asn1 asn1Subject;
    /// <summary>
    /// Signed part built by makeBasic. Its encoded bytes are exactly what gets hashed and signed.
    /// </summary>
    asn1 asn1Basic;
    /// <summary>
    /// thisUpdate as a DateTime.ToBinary number after the zone shift. makeSubject compares
    /// certificate dates against it, so the thisUpdate item must come before subject in the input,
    /// or the value is still 0 when the records are checked.
    /// </summary>
    long valueThisUpdate;
    /// <summary>
    /// Hours added to the thisUpdate text: -9 for JST and 0 for any other zone name.
    /// </summary>
    int valueThisTimeDiff;
    /// <summary>
    /// nextUpdate, stored by makeNextUpdate in the same ToBinary form as valueThisUpdate.
    /// </summary>
    long valueNextUpdate;
    int valueNextTimeDiff;
    long crlNumber;
    /// <summary>
    /// Complete encoded list: signed part, algorithm and signature. outCertRevoList writes these
    /// bytes unchanged.
    /// </summary>
    asn1 asn1Crl;
    /// <summary>
    /// Output path taken by getOutput. outCertRevoList opens it with FileMode.Create, which
    /// replaces an existing file.
    /// </summary>
    string fileName;

    xmlDesign xds;
    /// <summary>
    /// Record store. Issuer and certificate fields are read by record number and short key, and the
    /// CR, Of and ak entries are staged here until stackWrite or stackCancel.
    /// </summary>
    fileManagement fds;
    /// <summary>
    /// Item cursor for the list's content, shared by every helper. imOut only supplies the output
    /// name.
    /// </summary>
    intermediate imCrl;
    intermediate imOut;
    /// <summary>
    /// Result code: -1 before issueCrl runs, 0 on success, and otherwise the code set by the
    /// failing branch in issueCrl. That branch replaces any code a helper set deeper, such as 3805
    /// or 70132.
    /// </summary>
    int errCode;

    /// <summary>
    /// Leaves every owned object null, so lr and Dispose do nothing harmful on an instance that
    /// never issued a list.
    /// </summary>
    public beginX509crlPh2()
    {
        errCode = -1;
        valueSignatureAlgorithm = 0;
        issuerNumber = 0;
        valueThisUpdate = 0;
        valueThisTimeDiff = 0;
        valueNextUpdate = 0;
        valueNextTimeDiff = 0;
        crlNumber = 0;
        fileName = null;
        issuerKey = null;

        asn1SignatureAlgorithm = null;
        asn1Issuer = null;
        asn1Subject = null;
        asn1Basic = null;
        asn1Crl = null;
    }
    /// <summary>
    /// Disposes the key and each asn1 field that is set, then nulls them all. A second call
    /// therefore finds nothing left and does nothing.
    /// </summary>
    void lr()
    {
        if (issuerKey != null)
        {
            issuerKey.Dispose();
        }

        if (asn1SignatureAlgorithm != null)
        {
            asn1SignatureAlgorithm.Dispose();
        }
        if (asn1Issuer != null)
        {
            asn1Issuer.Dispose();
        }
        if (asn1Subject != null)
        {
            asn1Subject.Dispose();
        }
        if (asn1Basic != null)
        {
            asn1Basic.Dispose();
        }
        if (asn1Crl != null)
        {
            asn1Crl.Dispose();
        }
        issuerKey = null;
        asn1SignatureAlgorithm = null;
        asn1Issuer = null;
        asn1Subject = null;
        asn1Basic = null;
        asn1Crl = null;

    }
    /// <summary>
    /// Stops at the first failing step, because each step needs state from the ones before it.
    /// makeCertRevoList needs issuerKey and asn1Issuer from getIssuer, and outCertRevoList needs
    /// fileName from getOutput and asn1Crl from makeCertRevoList. Returns 0 on success, otherwise
    /// the error code reported for the failing step.
    /// </summary>
    public int issueCrl(xmlDesign XD, fileManagement FD, intermediate IMcrl, intermediate IMout)
    {

        // The collaborators go into fields because the helpers read them from there instead of
        // taking them as parameters.
        xds = XD;
        fds = FD;
        imCrl = IMcrl;
        imOut = IMout;
        errCode = 0;

        // New asn1 objects are made for each run and disposed at the end of this method, whatever
        // the outcome.
        asn1Basic = new asn1();
        asn1Issuer = new asn1();
        asn1Subject = new asn1();
        asn1Crl = new asn1();

        asn1SignatureAlgorithm = new asn1();

        if (getIssuer())
        {
            if (makeCertRevoList())
            {
                if (getOutput())
                {
                    if (outCertRevoList())
                    {
                        // Commits everything staged during the run, namely CR from
                        // makeCertRevoList, Of from getOutput and any ak entries. Every failure
                        // branch calls stackCancel instead, so no partial set is kept.
                        fds.stackWrite();
                    }
                    else
                    {
                        fds.stackCancel();
                        Module1.errorMessage(70110, "失効リストのファイル出力でエラーが発生しました。");
                        errCode = 70110;
                    }
                }
                else
                {
                    fds.stackCancel();
                    Module1.errorMessage(70112, "失効リストのファイル出力でエラーが発生しました。");
                    errCode = 70112;
                }
            }
            else
            {
                fds.stackCancel();
                Module1.errorMessage(70113, "失効リストの作成時にエラーが発生しました。");
                errCode = 70113;
            }
        }
        else
        {
            fds.stackCancel();
            Module1.errorMessage(70114, "認証局の取得時にエラーが発生しました。");
            errCode = 70114;
        }


        // Releases what the run created without waiting for Dispose. Nulling the fields afterwards
        // keeps lr from disposing the same objects a second time.
        if (issuerKey != null)
        {
            issuerKey.Dispose();
        }

        if (asn1SignatureAlgorithm != null)
        {
            asn1SignatureAlgorithm.Dispose();
        }
        if (asn1Crl != null)
        {
            asn1Crl.Dispose();
        }
        if (asn1Subject != null)
        {
            asn1Subject.Dispose();
        }
        if (asn1Issuer != null)
        {
            asn1Issuer.Dispose();
        }
        if (asn1Basic != null)
        {
            asn1Basic.Dispose();
        }
        issuerKey = null;
        asn1SignatureAlgorithm = null;
        asn1Crl = null;
        asn1Subject = null;
        asn1Issuer = null;
        asn1Basic = null;

        return errCode;
    }

    [return: MarshalAs(UnmanagedType.U1)]
    bool getIssuer()
    {
        bool wrstat;
        long[] snlist;
        byte[] wras0;

        int i, kk, hs, ws;
        long ws6;

        string wrs, wrsc, wrss;
        /*
            Nodeの位置を決める
            issuerノードの子タグを取出す
        */

        imCrl.resetIndex();

        if( imCrl.getItem() != "issuer" )
        {
            // Moves forward until it reaches an item named issuer or the end of the items, where
            // getItem returns null.
            do
            {
                imCrl.nextIndex();
            } while (imCrl.getItem() != null && imCrl.getItem() != "issuer");
        }
        // With no issuer item, the message reports whatever issuerNumber already holds, which is 0
        // on a fresh instance.
        if (imCrl.getItem() == null)
        {
            goto isout;
        }
        

        issuerNumber = imCrl.getInt64();

        // Linear search of the record numbers. A null list, an empty list or a list without the
        // number all end at isout.
        snlist = fds.getSerialNumberList();
        if (snlist != null)
        {
            i = 0;
            ws = snlist.Length;

            if (i < ws)
            {
                ws6 = issuerNumber;
                do
                {
                    if (snlist[i] == ws6)
                    {
                        goto issns;
                    }
                    i = i + 1;
                } while (i < ws);
                goto isout;

                issns:
                wras0 = fds.getSubject(ws6);
                asn1Issuer.setChar(wras0);

                // Settings are applied one at a time, and each optional field only when it is
                // present and non-empty. A missing field simply leaves that setter uncalled.
                issuerKey = new privatekey();

                // A negative Pt value is clamped to 0 before it is passed to setCspName together
                // with the Pn name.
                kk = (int)fds.getInt64(issuerNumber, "Pt");
                if (kk < 0)
                {
                    kk = 0;
                }

                wrsc = fds.getString(issuerNumber, "Pn");
                if (wrsc != null)
                {
                    if (wrsc.Length > 0)
                    {
                        issuerKey.setCspName(wrsc, kk);
                    }
                }

                wrs = fds.getString(issuerNumber, "Ht");
                if (wrs != null)
                {
                    if (wrs.Length > 0)
                    {
                        issuerKey.setHsmType(wrs);
                    }
                }

                hs = (int)fds.getInt64(issuerNumber, "Ks");
                if (hs > 0)
                {
                    issuerKey.setKeySize(hs);
                }

                wrss = fds.getString(issuerNumber, "sg");
                if (wrss != null)
                {
                    if (wrss.Length > 0)
                    {
                        issuerKey.setSignatureAlgorithm(wrss);
                    }
                }

                // Kn decides whether the public pair goes in through setN and setE. Kd decides
                // whether the private parameters go in through setD, setP, setQ, setDP, setDQ and
                // setInverseQ.
                if (fds.getArray(issuerNumber, "Kn") != null)
                {
                    issuerKey.setN(fds.getArray(issuerNumber, "Kn"));
                    issuerKey.setE(fds.getArray(issuerNumber, "Ke"));
                }

                if (fds.getArray(issuerNumber, "Kd") != null)
                {
                    issuerKey.setD(fds.getArray(issuerNumber, "Kd"));
                    issuerKey.setP(fds.getArray(issuerNumber, "Kp"));
                    issuerKey.setQ(fds.getArray(issuerNumber, "Kq"));
                    issuerKey.setDP(fds.getArray(issuerNumber, "K1"));
                    issuerKey.setDQ(fds.getArray(issuerNumber, "K2"));
                    issuerKey.setInverseQ(fds.getArray(issuerNumber, "Ki"));
                }

                // prepareProvider's result alone decides success here. When it returns false, this
                // method adds no message of its own.
                wrstat = issuerKey.prepareProvider();
                goto isbye;
            }
        }

        isout:
        Module1.errorMessage(70110, "issuerタグで指定された認証局が見つかりませんでした。");
        Module1.errorMessage2(issuerNumber + "は無効です。");
        errCode = 70110;

        wrstat = false;

        isbye:

        return wrstat;
    }

    [return: MarshalAs(UnmanagedType.U1)]
    bool makeCertRevoList()
    {
        int hs;
        byte[] hsha, sign;

        asn1 asn1Tmp;

        // makeBasic must run first, because it sets valueSignatureAlgorithm and
        // asn1SignatureAlgorithm, and both are read below.
        if (makeBasic(asn1Basic))
        {
            asn1Basic.getSize();

            // Selector from makeSignatureAlgorithm. The value 0, left when no signatureAlgorithm
            // item appeared, falls through to the last branch.
            hs = valueSignatureAlgorithm;
            if (hs == 1)
            {
                var SHA1 = new System.Security.Cryptography.SHA1CryptoServiceProvider();
                hsha = SHA1.ComputeHash(asn1Basic.getByte());
                SHA1.Dispose();
            }
            else if (hs == 2)
            {
                var SHA256 = new System.Security.Cryptography.SHA256Managed();
                hsha = SHA256.ComputeHash(asn1Basic.getByte());
                SHA256.Dispose();
            }
            else if (hs == 3)
            {
                var SHA384 = new System.Security.Cryptography.SHA384Managed();
                hsha = SHA384.ComputeHash(asn1Basic.getByte());
                SHA384.Dispose();
            }
            else if (hs == 4)
            {
                hsha = new byte[1] { 0 }; 
            }
            else 
            {
                var SHA512 = new System.Security.Cryptography.SHA512Managed();
                hsha = SHA512.ComputeHash(asn1Basic.getByte());
                SHA512.Dispose();
            }

            // A null from getSignHash is the only failure reported by this method, as code 70115.
            sign = issuerKey.getSignHash(hsha);
            if (sign != null)
            {
                asn1Tmp = new asn1();
                // BIT STRING with 0 unused bits, the form that holds the signature value.
                asn1Tmp.setBitString(0, sign);

                // Outer sequence in X.509 CRL order: signed part, algorithm identifier, then
                // signature.
                asn1Crl.setSequence(asn1Basic, asn1SignatureAlgorithm, asn1Tmp);
                fds.stackElementArray("CR", asn1Crl.getByte());

                asn1Tmp.Dispose();
                return true;
            }
            else
            {
                Module1.errorMessage(70115, "失効リストの署名に失敗しました。");
                Module1.errorMessage2("署名結果が想定外です。");
                errCode = 70115;
                return false;
            }

        }
        else
        {
            return false;
        }
    }

    [return: MarshalAs(UnmanagedType.U1)]
    bool makeBasic(asn1 retChild)
    {
        bool wrstat = false;
        int i = 0;
        int j;
        asn1[] asn1Tmp = new asn1[10];

        // getIssuer has moved the cursor, so it is reset here and then advanced past the first
        // item.
        imCrl.resetIndex();
        imCrl.nextIndex();

        if (imCrl.getItem() != null)
        {
            do
            {
                // The list item closes the children. It is tested before the count, so the closing
                // item is still found when 10 children are already held.
                if (imCrl.getItem() == "list")
                {
                    goto list;
                }
                else if (i >= 10)
                {
                    goto over;
                }


                if (imCrl.getItem() == "version")
                {
                    asn1Tmp[i] = new asn1();
                    wrstat = makeVersion(asn1Tmp[i]);
                    if (wrstat)
                    {
                        i = i + 1;
                    }
                    else
                    {
                        goto deret ;
                    }
                }
                else if (imCrl.getItem() == "signatureAlgorithm")
                {
                    asn1Tmp[i] = new asn1();
                    // Built into the shared field rather than into asn1Tmp[i], so that
                    // makeCertRevoList can reuse it. asn1Tmp[i] receives a copy of its bytes.
                    wrstat = makeSignatureAlgorithm(asn1SignatureAlgorithm);
                    asn1Tmp[i].setChar(asn1SignatureAlgorithm.getByte());
                    if (wrstat)
                    {
                        i = i + 1;
                    }
                    else
                    {
                        goto deret;
                    }
                }
                else if (imCrl.getItem() == "issuer")
                {
                    // The issuer name loaded by getIssuer is copied in as it is; no lookup happens
                    // here.
                    asn1Tmp[i] = new asn1();
                    asn1Tmp[i].setChar(asn1Issuer.getByte());
                    i = i + 1;
                }
                else if (imCrl.getItem() == "thisUpdate")
                {
                    asn1Tmp[i] = new asn1();
                    wrstat = makeThisUpdate(asn1Tmp[i]);
                    if (wrstat)
                    {
                        i = i + 1;
                    }
                    else
                    {
                        goto deret;
                    }
                }
                else if (imCrl.getItem() == "nextUpdate")
                {
                    asn1Tmp[i] = new asn1();
                    wrstat = makeNextUpdate(asn1Tmp[i]);
                    if (wrstat)
                    {
                        i = i + 1;
                    }
                    else
                    {
                        goto deret;
                    }
                }
                else if (imCrl.getItem() == "subject")
                {
                    // makeSubject fills the shared asn1Subject. When no record qualifies it stays
                    // at size 0 and no child is added, so the signed part has no
                    // revoked-certificates field.
                    wrstat = makeSubject(asn1Subject);
                    if (wrstat)
                    {
                        if (asn1Subject.getSize() != 0)
                        {
                            asn1Tmp[i] = new asn1();
                            asn1Tmp[i].setChar(asn1Subject.getByte());
                            i = i + 1;
                        }
                    }
                    else
                    {
                        goto deret;
                    }


                }
                else if (imCrl.getItem() == "extensions")
                {
                    asn1Tmp[i] = new asn1();
                    wrstat = makeExtensions(asn1Tmp[i]);
                    if (wrstat)
                    {
                        i = i + 1;
                    }
                    else
                    {
                        goto deret;
                    }

                }

                else if (imCrl.getItem() == "originalData")
                {
                    asn1Tmp[i] = new asn1();
                    wrstat = makeOrgdata(asn1Tmp[i]);
                    if (wrstat)
                    {
                        i = i + 1;
                    }
                    else
                    {
                        goto deret;
                    }


                }
                else
                {
                    Module1.errorMessage(70132, "処理できないタグが見つかりました。");
                    Module1.errorMessage2(imCrl.getItem() + "は無効です。");
                    errCode = 70132;
                    wrstat = false;
                    goto deret;
                }


                // Each child helper leaves the cursor on its own last item, so this step moves on
                // to the next child.
                imCrl.nextIndex();
            } while (imCrl.getItem() != null);
            // If the items run out before a list item, the encoding is skipped and wrstat is
            // returned as the last child left it.
            goto deret;


            list:
            j = 0;
            // Sizes are summed first so that one buffer can hold every child, and each child is
            // then copied at a running offset. For children of 3, 15 and 40 bytes, the buffer is
            // 58 bytes and the copies start at 0, 3 and 18.
            long length=0;

            if (0 < i)
            {
                do
                {
                    length = length + asn1Tmp[j].getSize();
                    j = j + 1;
                } while (j < i);

                if(length > 0)
                {
                    var pkilalit = new byte[length];
                    long lengthTmp = 0;

                    j = 0;
                    do
                    {
                        System.Array.ConstrainedCopy(asn1Tmp[j].getByte(), 0, pkilalit, (int)lengthTmp, (int)asn1Tmp[j].getSize());
                        lengthTmp = lengthTmp + asn1Tmp[j].getSize();
                        j = j + 1;

                    } while (j < i);

                    // setSequence wraps the joined bytes in one SEQUENCE.
                    retChild.setSequence(pkilalit);
                    wrstat = true;
                }
                else
                {
                    retChild.setNull();
                    Module1.errorMessage(70131, "listタグの子要素がありません。");
                    errCode = 70131;
                    wrstat = false;
                }
            }
            else
            {
                // Zero children also fail with 70131, after retChild is set to NULL.
                retChild.setNull();
                Module1.errorMessage(70131, "listタグの子要素がありません。");
                errCode = 70131;
                wrstat = false;
            }
            goto deret;

            over:
            Module1.errorMessage(70130, "listタグの子要素が多すぎます。");
            Module1.errorMessageI(11,"ヶ以上の子要素は使用できません。");
            errCode = 70130;
            wrstat = false;

        }

        // The children counted in i are released on every exit path, including over, which falls
        // through to this point.
        deret:

        j = 0;
        if (0 < i)
        {
            do
            {
                if (asn1Tmp[j] != null)
                {
                    asn1Tmp[j].Dispose();
                }
                j = j + 1;
            } while (j < i);
        }

        return wrstat;
    }


    [return: MarshalAs(UnmanagedType.U1)]
    bool makeVersion(asn1 retChild)
    {
        if (imCrl.getString() == "v1")
        {
            retChild.setInteger(0);
        }
        else if (imCrl.getString() == "v2")
        {
            retChild.setInteger(1);
        }
        else if (imCrl.getString() == "v3")
        {
            retChild.setInteger(2);
        }
        else
        {
            retChild.setInteger(1);
        }
        return true;
    }


    [return: MarshalAs(UnmanagedType.U1)]
    bool makeSignatureAlgorithm(asn1 retChild)
    {
        asn1 tmp;
        string wysout;

        wysout = fds.getString(issuerNumber, "sg");

        tmp = new asn1();

        var tmp2 = new asn1();
        if (wysout == "SHA-1")
        {
            tmp.setOID("1.2.840.113549.1.1.5");
            valueSignatureAlgorithm = 1;
        }
        else if (wysout == "SHA-256")
        {
            tmp.setOID("1.2.840.113549.1.1.11");
            valueSignatureAlgorithm = 2;
        }
        else if (wysout == "SHA-384")
        {
            tmp.setOID("1.2.840.113549.1.1.12");
            valueSignatureAlgorithm = 3;
        }
        else if (wysout == "SHA-224")
        {
            tmp.setOID("1.2.840.113549.1.1.14");
            valueSignatureAlgorithm = 4;
        }
        else if (wysout == "SHA-512")
        {
            tmp.setOID("1.2.840.113549.1.1.13");
            valueSignatureAlgorithm = 5;
        }
        else
        {
            tmp.setOID("1.2.840.113549.1.1.5");
            valueSignatureAlgorithm = 1;
        }
        // NULL parameters, the usual form for these RSA algorithm identifiers.
        tmp2.setNull();

        retChild.setSequence(tmp, tmp2);

        tmp2.Dispose();
        tmp.Dispose();

        return true;
    }

    [return: MarshalAs(UnmanagedType.U1)]
    bool makeThisUpdate(asn1 retChild)
    {
        string wysOut;
        System.DateTime wtm;
        try
        {
            wysOut = imCrl.getString();

            // JST is nine hours ahead of UTC, so 10:00 JST becomes 01:00. GMT, UTC and any other
            // name leave the time as written.
            if (wysOut == "JST")
            {
                valueThisTimeDiff = -9;
            }
            else if (wysOut == "GMT")
            {
                valueThisTimeDiff = 0;
            }
            else if (wysOut == "UTC")
            {
                valueThisTimeDiff = 0;
            }
            else
            {
                valueThisTimeDiff = 0;
            }

            // The cursor stays on the date item, and makeBasic's next step moves past it.
            imCrl.nextIndex();

            wtm = System.Convert.ToDateTime(imCrl.getString());
            wtm = wtm.AddHours(valueThisTimeDiff);

            retChild.setUTCTime(wtm);
            // Stored as a ToBinary number so that makeSubject can compare certificate dates with
            // it directly.
            valueThisUpdate = wtm.ToBinary();

            return true;
        }
        catch (Exception x)
        {
            Module1.errorMessage(70180, "thisUpdateタグの子要素には日時を指定してください。");
            Module1.errorMessage2(imCrl.getString() + "は無効です。");
            Module1.errorMessage2(x.Message);
            return false;
        }
    }

    [return: MarshalAs(UnmanagedType.U1)]
    bool makeNextUpdate(asn1 retChild)
    {
        string wysOut;
        System.DateTime wtm;

        try
        {
            wysOut = imCrl.getString();

            if (wysOut == "JST")
            {
                valueNextTimeDiff = -9;
            }
            else if (wysOut == "GMT")
            {
                valueNextTimeDiff = 0;
            }
            else if (wysOut == "UTC")
            {
                valueNextTimeDiff = 0;
            }
            else
            {
                valueNextTimeDiff = 0;
            }

            imCrl.nextIndex();

            wtm = System.Convert.ToDateTime(imCrl.getString());
            wtm = wtm.AddHours(valueNextTimeDiff);

            retChild.setUTCTime(wtm);

            valueNextUpdate = wtm.ToBinary();

            return true;

        }
        catch (Exception x)
        {
            Module1.errorMessage(70190, "nextUpdateタグの子要素には日時を指定してください。");
            Module1.errorMessage2(imCrl.getString() + "は無効です。");
            Module1.errorMessage2(x.Message);
            return false;
        }

    }

    [return: MarshalAs(UnmanagedType.U1)]
    bool makeSubject(asn1 retChild)
    {
        int i;
        int kk, ks;
        long wqlg;
        long[] snlist;
        bool wrstat = false;
        string wrs;

        if (imCrl.getString() != "originalData")
        {
            snlist = fds.getSerialNumberList();

            // A null or empty record list leaves wrstat false, and makeBasic treats that as
            // failure.
            if (snlist != null)
            {
                int j = snlist.Length;
                if(j !=0)
                {
                    asn1[] chg = new asn1[j];
                    long ig, xg;
                    long nl, nl2;
                    long ag, ab;

                    ig = 0;
                    nl = 0; nl2 = 0;
                    // nl walks every record, while nl2 counts only the kept entries, so chg fills
                    // from index 0 with no gaps.
                    while (nl < snlist.Length)
                    {
                        try
                        {
                            i = (int)nl;

                            // Records of other issuers, and records without a revocation date in
                            // rd, are skipped.
                            if (fds.getInt64(snlist[i], "is") != issuerNumber)
                            {
                                goto zteel;
                            }

                            wrs = fds.getString(snlist[i], "rd");
                            if (string.IsNullOrEmpty(wrs))
                            {
                                goto zteel;
                            }

                            // Convert.ToDateTime throws on text it cannot read. The catch below
                            // then ends the list with an error.
                            System.DateTime wdtgm = System.Convert.ToDateTime(wrs);

                            // rz gives the revocation date's zone, and only JST shifts it, by -9
                            // hours.
                            wrs = fds.getString(snlist[i], "rz");
                            if (!string.IsNullOrEmpty(wrs))
                            {
                                if (wrs == "JST")
                                {
                                    wdtgm = wdtgm.AddHours(-9);
                                }
                            }

                            // A record is kept only if it was revoked no later than thisUpdate,
                            // does not expire before it (na), and is already valid at it (nb). For
                            // a thisUpdate of 01:00, a record revoked at 02:00 is skipped. All
                            // three tests compare ToBinary numbers.
                            if (wdtgm.ToBinary() > valueThisUpdate)
                            {
                                goto zteel;
                            }

                            wrs = fds.getString(snlist[i], "na");
                            if (string.IsNullOrEmpty(wrs))
                            {
                                goto zteel;
                            }

                            System.DateTime wdtna = System.Convert.ToDateTime(wrs);

                            // nt decides the JST shift for both the na date and the nb date.
                            wrs = fds.getString(snlist[i], "nt");
                            if (!string.IsNullOrEmpty(wrs))
                            {
                                if (wrs == "JST")
                                {
                                    wdtna = wdtna.AddHours(-9);
                                }
                            }

                            if (wdtna.ToBinary() < valueThisUpdate)
                            {
                                goto zteel;
                            }

                            wrs = fds.getString(snlist[i], "nb");
                            if (string.IsNullOrEmpty(wrs))
                            {
                                goto zteel;
                            }

                            System.DateTime wdtnb = System.Convert.ToDateTime(wrs);

                            wrs = fds.getString(snlist[i], "nt");
                            if (!string.IsNullOrEmpty(wrs))
                            {
                                if (wrs == "JST")
                                {
                                    wdtnb = wdtnb.AddHours(-9);
                                }
                            }

                            if (wdtnb.ToBinary() > valueThisUpdate)
                            {
                                goto zteel;
                            }

                            ig = nl2;

                            chg[ig] = new asn1();
                            var mry1 = new asn1();
                            // Entry fields: the record's serial number, then the revocation time
                            // after the zone shift.
                            mry1.setInteger(snlist[i]);

                            var mry2 = new asn1();
                            mry2.setUTCTime(wdtgm);

                            // A reason code of 0 adds no entry extension. Any other value adds the
                            // reason code extension: SEQUENCE { OID, OCTET STRING(ENUMERATED) },
                            // wrapped in a one-element SEQUENCE. The stored 7 to 9 (removeFromCRL,
                            // privilegeWithdrawn, aaCompromise) are 8 to 10 in a CRL.
                            kk = (int)fds.getInt64(snlist[i], "rc");
                            if (kk != 0)
                            {
                                var mry3 = new asn1();
                                mry3.setEnumerated(kk >= 7 ? kk + 1 : kk);

                                var mry4 = new asn1();
                                mry4.setOctetString(mry3.getByte());

                                var mry5 = new asn1();
                                mry5.setOID("2.5.29.21");

                                var mry6 = new asn1();
                                mry6.setSequence(mry5, mry4);

                                var mry7 = new asn1();
                                mry7.setSequence(mry6);

                                chg[ig].setSequence(mry1, mry2, mry7);

                                mry7.Dispose();
                                mry6.Dispose();
                                mry5.Dispose();
                                mry4.Dispose();
                                mry3.Dispose();
                            }
                            else
                            {
                                chg[ig].setSequence(mry1, mry2);
                            }

                            nl2 = nl2 + 1;

                            mry2.Dispose();
                            mry1.Dispose();
                        }
                        catch (Exception x)
                        {
                            Module1.errorMessage(70103, "失効した証明書の読み込みに失敗しました。");
                            // The number of the failing record is put in the message, and the
                            // method returns at once.
                            Module1.errorMessage2(snlist[nl] + "は無効です。");
                            Module1.errorMessage2(x.Message);
                            return false;
                        }

                        zteel:

                        nl = nl + 1;
                    }

                    // Kept entries are joined as in makeBasic: sizes summed, each entry copied at
                    // its running offset, then wrapped in one SEQUENCE.
                    if (nl2 != 0)
                    {
                        byte[] wrzy;

                        ag = 0;

                        xg = 0;
                        if (0 < nl2)
                        {
                            do
                            {
                                ag = ag + chg[xg].getSize();
                                xg = xg + 1;
                            } while (xg < nl2);

                            if (ag > 0)
                            {
                                wrzy = new byte[ag];
                                ab = 0;
                                ig = 0;
                                do
                                {
                                    ks = (int)ig;
                                    System.Array.ConstrainedCopy(chg[ks].getByte(), 0, wrzy, (int)ab, (int)chg[ks].getSize());
                                    ab = ab + chg[ks].getSize();
                                    ig = ig + 1;
                                } while (ig < nl2);

                                retChild.setSequence(wrzy);
                                wrstat = true;
                            }
                            else
                            {
                                Module1.infoMessage("作成する失効リストには、失効した証明書がありません。");
                                wrstat = true;
                            }
                        }
                        else
                        {
                            Module1.infoMessage("作成する失効リストには、失効した証明書がありません。");
                            wrstat = true;
                        }
                    }
                    else
                    {
                        // Having no qualifying record is not an error. retChild stays unset, true
                        // is returned, and makeBasic then sees size 0 and omits the field.
                        Module1.infoMessage("作成する失効リストには、失効した証明書がありません。");
                        wrstat = true;
                    }
                }
            }
        }
        else
        {
            // originalData form: children come from makeOriginal until the item named subject, at
            // most 20 of them, and are joined with setChar rather than setSequence.
            asn1[] asn1Tmp = new asn1[20];

            i = 0;

            imCrl.nextIndex();

            if (imCrl.getItem() != null)
            {
                do
                {
                    if (imCrl.getItem() == "subject")
                    {
                        goto subj;
                    }
                    else if ( i >= 20 )
                    {
                        goto over;
                    }

                    asn1Tmp[i] = new asn1();

                    if (imCrl.getItem() == "originalData")
                    {
                        var mkori = new makeOriginal();
                        wrstat = mkori.makeAsn1(imCrl, asn1Tmp[i]);
                        if (wrstat)
                        {
                            i = i + 1;
                        }
                        else
                        {
                            goto wasret ;
                        }
                    }
                    else
                    {
                        Module1.errorMessage(70102, "処理できないタグが見つかりました。");
                        Module1.errorMessage2(imCrl.getItem() + "は無効です。");
                        errCode = 70102;
                        wrstat = false;
                        goto wasret;
                    }

                    imCrl.nextIndex();
                } while (imCrl.getItem() != null);
                goto wasret;


                subj:
                long fwlen;
                fwlen = 0;
                kk = 0;
                if (0 < i)
                {
                    do
                    {
                        fwlen = fwlen + asn1Tmp[kk].getSize();
                        kk = kk + 1;
                    } while (kk < i);
                    if (fwlen > 0)
                    {
                        byte[] wry = new byte[fwlen];
                        wqlg = 0;

                        kk = 0;
                        do
                        {
                            System.Array.ConstrainedCopy(asn1Tmp[kk].getByte(), 0, wry, (int)wqlg, (int)asn1Tmp[kk].getSize());
                            wqlg = wqlg + asn1Tmp[kk].getSize();
                            kk = kk + 1;

                        } while (kk < i);
                        retChild.setChar(wry);
                        wrstat = true;
                    }
                    else
                    {
                        Module1.errorMessage(70101, "subjectタグの子要素がありません。");
                        errCode = 70101;
                        wrstat = false;
                    }
                }
                else
                {
                    Module1.errorMessage(70101, "subjectタグの子要素がありません。");
                    errCode = 70101;
                    wrstat = false;
                }
                goto wasret;


                over:

                Module1.errorMessage(70100, "subjectタグの子要素が多すぎます。");
                Module1.errorMessageI(21, "ヶ以上の子要素は使用できません。");

                errCode = 70100;
                wrstat = false;

            }

            // The children counted in i are released on every exit path of the originalData form.
            wasret:

            kk = 0;
            if (0 < i)
            {
                do
                {
                    if (asn1Tmp[kk] != null)
                    {
                        asn1Tmp[kk].Dispose();
                    }
                    kk = kk + 1;
                } while (kk < i);
            }
        }

        return wrstat;
    }

    [return: MarshalAs(UnmanagedType.U1)]
    bool makeExtensions(asn1 retChild)
    {
        bool wrstat = false;
        int i = 0;
        int j;

        asn1[] wasn1 = new asn1[10];

        imCrl.nextIndex();

        if (imCrl.getItem() != null)
        {
            do
            {
                // The closing extensions item is tested before the count, so a full set of 10 can
                // still close normally.
                if (imCrl.getItem() == "extensions")
                {
                    goto extl;
                }
                else if (i >= 10)
                {
                    goto over;
                }

                wasn1[i] = new asn1();

                if (imCrl.getItem() == "authorityKeyIdentifier")
                {
                    wrstat = makeAuthorityKeyIdentifier(wasn1[i]);
                    if (!wrstat)
                    {
                        goto extf;
                    }
                }
                else if (imCrl.getItem() == "cRLNumber")
                {
                    wrstat = makeCrlNumber(wasn1[i]);
                    if (!wrstat)
                    {
                        goto extf ;
                    }
                }
                else if (imCrl.getItem() == "originalData")
                {
                    wrstat = makeOrgdata(wasn1[i]);
                    if (!wrstat)
                    {
                        goto extf;
                    }
                }
                else
                {
                    Module1.errorMessage(70212, "処理できないタグが見つかりました。");
                    Module1.errorMessage2(imCrl.getItem() + "は無効です。");
                    errCode = 70212;
                    wrstat = false;
                    goto extf;
                }


                // The counter moves only after a child succeeds, so i counts completed extensions.
                i = i + 1;
                imCrl.nextIndex();
            } while (imCrl.getItem() != null);
            goto extf;

            extl:
            long ws;
            ws = 0;

            j = 0;
            if (0 < i)
            {
                do
                {
                    ws = ws + wasn1[j].getSize();
                    j = j + 1;
                } while (j < i);

                if (ws > 0)
                {
                    var asn1Tmp = new asn1();

                    byte[] wrs = new byte[ws];
                    long wsl = 0;

                    j = 0;
                    do
                    {
                        System.Array.ConstrainedCopy(wasn1[j].getByte(), 0, wrs, (int)wsl, (int)wasn1[j].getSize());
                        wsl = wsl + wasn1[j].getSize();
                        j = j + 1;

                    } while (j < i);

                    asn1Tmp.setSequence(wrs);

                    retChild.setCSA0(asn1Tmp.getByte());
                    asn1Tmp.Dispose();

                    wrstat = true;
                }
            }
            goto extf;

            over:

            Module1.errorMessage(70210, "extensionsタグの子要素が多すぎます。");
            Module1.errorMessageI(11, "ヶ以上の子要素は使用できません。");
            errCode = 70210;
            wrstat = false;
        }

        extf:

        j = 0;
        if (0 < i)
        {
            do
            {
                if (wasn1[j] != null)
                {
                    wasn1[j].Dispose();
                }
                j = j + 1;
            } while (j < i);
        }

        return wrstat;
    }

    [return: MarshalAs(UnmanagedType.U1)]
    bool makeAuthorityKeyIdentifier(asn1 retChild)
    {
        asn1[] asn1Tmp;
        int i;
        bool wrstat = true;
        int j;
        asn1 tmp1, tmp2, tmp3, tmp4;

        int ww;

        int ns6;
        long lg6, ix;

        byte[] fl, f2;

        byte[] ws0;

        if (imCrl.getString() == "file")
        {
            imCrl.nextIndex();
            ws0 = Module1.file2byte(imCrl.getString());
            retChild.setChar(ws0);
            fds.stackElementArray("ak", ws0);
        }
        else if (imCrl.getString() == "base64")
        {
            imCrl.nextIndex();
            fl = Module1.base642byte(imCrl.getString());
            retChild.setChar(fl);
            fds.stackElementArray("ak", fl);
        }
        else if (imCrl.getString() == "hex")
        {
            imCrl.nextIndex();
            f2 = Module1.hex2byte(imCrl.getString());
            retChild.setChar(f2);
            fds.stackElementArray("ak", f2);
        }
        else
        {

            // critical gives 1 and non-critical gives 0. Anything else gives ~0, which is -1, and
            // -1 leaves the BOOLEAN out of the extension.
            if (imCrl.getString() == "critical")
            {
                ww = 1;
            }
            else
            {
                ww = 0;
                if (imCrl.getString() != "non-critical")
                {
                    ww = ~ww;
                }
            }

            asn1Tmp = new asn1[5];
            i = 0;

            imCrl.nextIndex();
            if (imCrl.getItem() != null)
            {
                do
                {
                    if (imCrl.getItem() == "authorityKeyIdentifier")
                    {
                        goto makeAk;
                    }
                    else if ( i >= 5 )
                    {
                        goto over;
                    }

                    asn1Tmp[i] = new asn1();
                    if (imCrl.getItem() == "issuerKeyHash")
                    {
                        wrstat = makeIssuerKeyHash(asn1Tmp[i]);
                        if (!wrstat)
                        {
                            goto akret;
                        }
                    }
                    else if (imCrl.getItem() == "issuerSubject")
                    {
                        wrstat = makeIssuerSubject(asn1Tmp[i]);
                        if (!wrstat)
                        {
                            goto akret ;
                        }
                    }
                    else if (imCrl.getItem() == "issuerSerialNumber")
                    {
                        wrstat = makeIssuerSirialNumber(asn1Tmp[i]);
                        if (!wrstat)
                        {
                            goto akret;
                        }
                    }
                    else
                    {
                        Module1.errorMessage(70232, "処理できないタグが見つかりました。");
                        Module1.errorMessage2(imCrl.getItem() + "は無効です。");
                        errCode = 70232;
                        wrstat = false;
                        goto akret;
                    }

                    i = i + 1; 
                    imCrl.nextIndex();
                } while (imCrl.getItem() != null);
                goto akret;


                makeAk:
                if (i == 0)
                { 
                    asn1Tmp[0] = new asn1();
                    asn1Tmp[1] = new asn1();
                    asn1Tmp[2] = new asn1();

                    makeIssuerKeyHash(asn1Tmp[0]);
                    makeIssuerSubject(asn1Tmp[1]);
                    makeIssuerSirialNumber(asn1Tmp[2]);

                    i = 3;
                }

                lg6 = 0;

                ns6 = 0;
                if (0 < i)
                {
                    do
                    {
                        lg6 = lg6 + asn1Tmp[ns6].getSize();
                        ns6 = ns6 + 1;
                    } while (ns6 < i);
                    if (lg6 > 0)
                    {
                        tmp1 = new asn1();
                        tmp2 = new asn1();
                        tmp3 = new asn1();
                        tmp4 = new asn1();

                        byte[] wry = new byte[lg6];
                        ix = 0;

                        j = 0;
                        do
                        {
                            System.Array.ConstrainedCopy(asn1Tmp[j].getByte(), 0, wry, (int)ix, (int)asn1Tmp[j].getSize());
                            ix = ix + asn1Tmp[j].getSize();
                            j = j + 1;

                        } while (j < i);

                        tmp1.setSequence(wry);
                        tmp2.setOID("2.5.29.35");

                        tmp3.setOctetString(tmp1.getByte());

                        if (ww == 1)
                        {
                            tmp4.setBoolean(true);
                            retChild.setSequence(tmp2, tmp4, tmp3);
                        }
                        else if (ww == 0)
                        {
                            tmp4.setBoolean(false);
                            retChild.setSequence(tmp2, tmp4, tmp3);
                        }
                        else
                        {
                            retChild.setSequence(tmp2, tmp3);
                        }

                        // Staged under ak, and kept only if issueCrl reaches stackWrite.
                        fds.stackElementArray("ak", retChild.getByte());

                        tmp4.Dispose();
                        tmp3.Dispose();
                        tmp2.Dispose();
                        tmp1.Dispose();

                        wrstat = true;
                    }
                }
                goto akret;

                over:

                Module1.errorMessage(70230, "authorityKeyIdentifierタグの子要素が多すぎます。");
                Module1.errorMessageI(6,"ヶ以上の子要素は使用できません。");

                errCode = 70230;
                wrstat = false;

            }

            akret:

            j = 0;
            if (0 < i)
            {
                do
                {
                    if ( asn1Tmp[j] != null)
                    {
                        asn1Tmp[j].Dispose();
                    }
                    j = j + 1;
                } while (j < i);
            }
        }

        return wrstat;
    }


    [return: MarshalAs(UnmanagedType.U1)]
    bool makeIssuerKeyHash(asn1 retChild)
    {
        byte[] tmp;

        tmp = fds.getArray (issuerNumber, "sk");
        if (tmp == null)
        {
            tmp = new byte[20];
            tmp[0] = 0;
            tmp[1] = 0;
            tmp[2] = 0;
            tmp[3] = 0;
            tmp[4] = 0;
            tmp[5] = 0;
            tmp[6] = 0;
            tmp[7] = 0;
            tmp[8] = 0;
            tmp[9] = 0;
            tmp[10] = 0;
            tmp[11] = 0;
            tmp[12] = 0;
            tmp[13] = 0;
            tmp[14] = 0;
            tmp[15] = 0;
            tmp[16] = 0;
            tmp[17] = 0;
            tmp[18] = 0;
            tmp[19] = 0;

        }

        retChild.setCS80(tmp);

        return true;
    }

    [return: MarshalAs(UnmanagedType.U1)]
    bool makeIssuerSubject(asn1 retChild)
    {
        asn1 tmp1 = new asn1();
        tmp1.setCSA4(asn1Issuer.getByte());
        retChild.setCSA1(tmp1.getByte());
        tmp1.Dispose();

        return true;
    }

    [return: MarshalAs(UnmanagedType.U1)]
    bool makeIssuerSirialNumber(asn1 retChild)
    {
        int i;
        long t;
        byte[] tmp;

        int j;

        long ws, wq;

        ws = issuerNumber;
        t = ws;

        wq = fds.getInt64(ws, "sm");
        if ( wq > 0)
        {
            t = wq;
        }
        
        // A first byte of 0x80 or more gets one 0x00 before it, as in a positive INTEGER.
        j = (t.ToString("x").Length+1)/2;
        if ((t >> (j * 8 - 1)) != 0) j++;

        // j is the number of hex digits, halved and rounded up, plus the one byte the check above
        // may add. For 0x123, the text has 3 digits, j is 2, and bit 15 is clear, giving 01 23.
        // For 0x80, j starts at 1, bit 7 is set, so j becomes 2 and the bytes are 00 80.
        tmp = new byte[j];

        i = j - 1;
        if (i >= 0)
        {
            do
            {
                // Fills the array from its last byte backward, so the most significant byte comes
                // first.
                tmp[i] = (byte)(t % 256);
                t = t / 256;
                i = i - 1;
            } while (i >= 0);
        }

        retChild.setCS82(tmp);

        return true;

    }

    [return: MarshalAs(UnmanagedType.U1)]
    bool makeCrlNumber(asn1 retChild)
    {
        int ww;

        long iw;
        asn1 tmp1, tmp2, tmp3, tmp4;

        if (imCrl.getString() == "critical")
        {
            ww = 1;
        }
        else
        {
            ww = 0;
            if (imCrl.getString() != "non-critical")
            {
                ww = ~ww;
            }
        }
        imCrl.nextIndex();

        // The cursor stays on the number item, and makeExtensions then steps past it.
        iw = imCrl.getInt64();

        tmp1 = new asn1();
        tmp2 = new asn1();
        tmp3 = new asn1();
        tmp4 = new asn1();

        tmp1.setInteger(iw);
        tmp2.setOctetString(tmp1.getByte());
        tmp3.setOID("2.5.29.20");

        if (ww == 1)
        {
            tmp4.setBoolean(true);
            retChild.setSequence(tmp3, tmp4, tmp2);
        }
        else if (ww == 0)
        {
            tmp4.setBoolean(false);
            retChild.setSequence(tmp3, tmp4, tmp2);
        }
        else
        {
            retChild.setSequence(tmp3, tmp2);
        }

        tmp4.Dispose();
        tmp3.Dispose();
        tmp2.Dispose();
        tmp1.Dispose();

        return true;
    }

    [return: MarshalAs(UnmanagedType.U1)]
    bool makeOrgdata(asn1 retChild)
    {
        bool wrstat = false;
        int i;
        asn1[] asn1Tmp;

        int j;
        long ws;
        long idx;

        if (imCrl.getString() == "file")
        {
            imCrl.nextIndex();
            byte[] wrs = Module1.file2byte(imCrl.getString());
            retChild.setChar(wrs);

            wrstat = true;
        }
        else if (imCrl.getString() == "base64")
        {
            imCrl.nextIndex();
            byte[] wrs = Module1.base642byte(imCrl.getString());
            retChild.setChar(wrs);
            wrstat = true;
        }
        else if (imCrl.getString() == "hex")
        {
            imCrl.nextIndex();
            byte[] wrs = Module1.hex2byte(imCrl.getString());
            retChild.setChar(wrs);

            wrstat = true;
        }
        else
        {
            asn1Tmp = new asn1[5];

            makeOriginal wkbe;

            i = 0;

            imCrl.nextIndex();
            if (imCrl.getItem() != null)
            {
                do
                {
                    // The closing originalData item is tested before the count, so 5 children can
                    // still close normally, and a 6th child goes to over.
                    if (imCrl.getItem() == "originalData")
                    {
                        goto orgl;
                    }
                    else if ( i >= 5 )
                    {
                        goto over;
                    }


                    asn1Tmp[i] = new asn1();
                    wkbe = new makeOriginal();
                    wrstat = wkbe.makeAsn1(imCrl, asn1Tmp[i]);
                    // Each makeOriginal is disposed right after use; only its output in asn1Tmp[i]
                    // is kept.
                    wkbe.Dispose();
                    if (!wrstat)
                    {
                        goto orgm;
                    }

                    i = i + 1; 
                    imCrl.nextIndex();
                } while (imCrl.getItem() != null);
                goto orgm;

                orgl:
                ws = 0;
                j = 0;
                if (0 < i)
                {
                    do
                    {
                        ws = ws + asn1Tmp[j].getSize();
                        j = j + 1;
                    } while (j < i);
                    if (ws > 0)
                    {
                        byte[] wry = new byte[ws];
                        idx = 0;

                        j = 0;
                        do
                        {
                            System.Array.ConstrainedCopy(asn1Tmp[j].getByte(), 0, wry, (int)idx, (int)asn1Tmp[j].getSize());
                            idx = idx + asn1Tmp[j].getSize();
                            j = j + 1;

                        } while (j < i);
                        retChild.setChar(wry);
                        wrstat = true;
                    }
                    else
                    {
                        retChild.setNull();
                        Module1.errorMessage(70381, "originalDataタグの子要素がありません。");
                        errCode = 70381;
                        wrstat = false;
                    }
                }
                else
                {
                    retChild.setNull();
                    Module1.errorMessage(70381, "originalDataタグの子要素がありません。");
                    errCode = 70381;
                    wrstat = false;
                }
                goto orgm;

                over:

                Module1.errorMessage(70380, "originalDataタグの子要素が多すぎます。");
                Module1.errorMessageI(6,"ヶ以上の子要素は使用できません。");

                errCode = 70380;
                wrstat = false;

            }

            orgm:

            j = 0;
            if (0 < i)
            {
                do
                {
                    if (asn1Tmp[j] != null)
                    {
                        asn1Tmp[j].Dispose();
                    }
                    j = j + 1;
                } while (j < i);
            }
        }

        return wrstat;
    }


    /// <summary>
    /// Takes the output name as given and always succeeds. It is not checked here, and is kept
    /// under "Of" for the listing.
    /// </summary>
    [return: MarshalAs(UnmanagedType.U1)]
    bool getOutput()
    {
        fileName = imOut.getString();
        fds.stackElementString("Of", fileName);
        return true;
    }

    [return: MarshalAs(UnmanagedType.U1)]
    bool outCertRevoList()
    {
        try
        {
            System.IO.FileStream fs = new System.IO.FileStream(fileName, System.IO.FileMode.Create);
            System.IO.BinaryWriter bw = new System.IO.BinaryWriter(fs);
            bw.Write(asn1Crl.getByte());
            fs.Close();
            bw.Dispose();
            fs.Dispose();
        }
        catch (Exception e)
        {
            errCode = 3805;
            Module1.errorMessage(3805, "失効リストファイルの作成に失敗しました。");
            Module1.errorMessage2(e.Message);
            return false;
        }
        return true;
    }

    /// <summary>
    /// Work is done only when disposing is true. With false, nothing is released.
    /// </summary>
    protected virtual void Dispose([MarshalAs(UnmanagedType.U1)] bool disposing)
    {
        if (disposing)
        {
            lr();
        }
    }

    /// <summary>
    /// Releases through lr. SuppressFinalize then tells the runtime this instance needs no
    /// finalization.
    /// </summary>
    public void Dispose()
    {
        Dispose(true);
        GC.SuppressFinalize(this);
    }
}
