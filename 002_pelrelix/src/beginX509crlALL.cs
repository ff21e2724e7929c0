/*
 * Builds and signs an X.509 certificate revocation list for each certificate authority in
 * fileManagement's authority list, and writes each list to its own .crl file. xmlProcess walks the
 * authority serial numbers and stores the current one in issuerNumber, which every helper reads
 * from fds rather than taking as a parameter. For each authority in its validity period, getIssuer
 * loads the key and sets valueSignatureAlgorithm. makeCertRevoList then builds the to-be-signed
 * body through makeBasic and makeSubject, hashes it and signs the hash. outCertRevoList writes the
 * encoded bytes, and errCode keeps the last failure code seen.
 */
using System;
using System.IO;
using System.Runtime.InteropServices;

internal class beginX509crlALL : IDisposable
{
	/// <summary>
	/// Holds the code of the most recent failure in the current xmlProcess call. It stays 0 when
	/// every authority either succeeded or was skipped.
	/// </summary>
	private int errCode;

	private xmlDesign xds;

	private fileManagement fds;

	/// <summary>
	/// Serial number of the authority being processed. getIssuer, makeBasic,
	/// makeSignatureAlgorithm, makeSubject and outCertRevoList all read it.
	/// </summary>
	private long issuerNumber;

	/// <summary>
	/// Hash choice that getIssuer sets from the "sg" name: 1 to 4 for SHA-1, SHA-256, SHA-384 and
	/// SHA-512, and 5 for any other name. It is not reset per authority, so an empty "sg" keeps the
	/// earlier authority's value, or 0 on the first one.
	/// </summary>
	private int valueSignatureAlgorithm;

	public beginX509crlALL()
	{
	}

	private void ls()
	{
	}

	/// <summary>
	/// Handles every authority in turn. A failure is logged and recorded in errCode but does not
	/// stop the loop, so the returned code is the last failure's. A null authority list returns 0.
	/// An unparsable "nb" or "na" date throws from Convert.ToDateTime and is not caught here.
	/// </summary>
	public int xmlProcess(xmlDesign XD, fileManagement FD)
	{
		xds = XD;
		fds = FD;
		errCode = 0;
		long[] authorityList = FD.getAuthorityList();
		if (authorityList != null)
		{
			int index = 0;
			while (index < authorityList.Length)
			{
				issuerNumber = authorityList[index];
				string keyUsage = fds.getString(issuerNumber, "ku");
				string keyUsageCritical = fds.getString(issuerNumber, "k-");
				// Skips the authority when key usage is marked critical and lacks cRLSign. A key usage
				// that is absent or not critical lets the authority through.
				if ((string.IsNullOrEmpty(keyUsage) || keyUsage.IndexOf("cRLSign") < 0) && (!string.IsNullOrEmpty(keyUsageCritical) && keyUsageCritical == "critical"))
				{
					index = index + 1;
					continue;
				}
				DateTime notBefore = Convert.ToDateTime(fds.getString(issuerNumber, "nb"));
				DateTime notAfter = Convert.ToDateTime(fds.getString(issuerNumber, "na"));
				string timeZone = fds.getString(issuerNumber, "nt");
				// A "JST" validity time is moved back by the nine-hour JST offset before it is
				// compared with the clock.
				if (!string.IsNullOrEmpty(timeZone) && timeZone == "JST")
				{
					notBefore = notBefore.AddHours(-9);
					notAfter = notAfter.AddHours(-9);
				}
				DateTime now = DateTime.Now;
				// Both bounds are inclusive. An authority outside its validity period is also
				// skipped.
				if (!(notBefore <= now) || !(DateTime.Now <= notAfter))
				{
					index = index + 1;
					continue;
				}
				Module1.infoMessage(string.Concat("シリアル番号が ", issuerNumber.ToString(), " の認証局の失効リストを作成します。"));
				asn1 issuerName = new asn1();
				privatekey issuerKey = new privatekey();
				// getIssuer must run first, because it loads the signing key and sets
				// valueSignatureAlgorithm, and makeCertRevoList depends on both.
				if (getIssuer(issuerKey, issuerName))
				{
					asn1 certRevoList = new asn1();
					if (makeCertRevoList(issuerKey, certRevoList))
					{
						if (outCertRevoList(certRevoList))
						{
							Module1.infoMessage("失効リストを作成しました。");
						}
						else
						{
							Module1.errorMessage(20110, "失効リストのファイル出力でエラーが発生しました。");
							errCode = 20110;
						}
					}
					else
					{
						Module1.errorMessage(20113, "失効リストの作成時にエラーが発生しました。");
						errCode = 20113;
					}
					if (certRevoList != null)
					{
						certRevoList.Dispose();
					}
				}
				else
				{
					Module1.errorMessage(20114, "認証局の取得時にエラーが発生しました。");
					errCode = 20114;
				}
				issuerKey.Dispose();
				if (issuerKey != null)
				{
					issuerKey.Dispose();
				}
				if (issuerName != null)
				{
					issuerName.Dispose();
				}
				index = index + 1;
			}
		}
		return errCode;
	}

	[return: MarshalAs(UnmanagedType.U1)]
	private bool getIssuer(privatekey Ikey, asn1 retChild)
	{
		byte[] subject = fds.getSubject(issuerNumber);
		retChild.setChar(subject);
		int providerType = (int)fds.getInt64(issuerNumber, "Pt");
		providerType = (providerType >= 0 ? providerType : 0);
		string providerName = fds.getString(issuerNumber, "Pn");
		if (providerName != null && providerName.Length > 0)
		{
			Ikey.setCspName(providerName, providerType);
		}
		string hsmType = fds.getString(issuerNumber, "Ht");
		if (hsmType != null && hsmType.Length > 0)
		{
			Ikey.setHsmType(hsmType);
		}
		int keySize = (int)fds.getInt64(issuerNumber, "Ks");
		if (keySize > 0)
		{
			Ikey.setKeySize(keySize);
		}
		string signatureName = fds.getString(issuerNumber, "sg");
		if (signatureName != null && signatureName.Length > 0)
		{
			Ikey.setSignatureAlgorithm(signatureName);
			if (signatureName == "SHA-1")
			{
				valueSignatureAlgorithm = 1;
			}
			else if (signatureName == "SHA-256")
			{
				valueSignatureAlgorithm = 2;
			}
			else if (signatureName == "SHA-384")
			{
				valueSignatureAlgorithm = 3;
			}
			else if (signatureName == "SHA-512")
			{
				valueSignatureAlgorithm = 4;
			}
			else
			{
				// SHA-224 also lands here, because only four names are matched.
				valueSignatureAlgorithm = 5;
			}
		}
		if (fds.getArray(issuerNumber, "Kn") != null)
		{
			Ikey.setN(fds.getArray(issuerNumber, "Kn"));
			Ikey.setE(fds.getArray(issuerNumber, "Ke"));
		}
		if (fds.getArray(issuerNumber, "Kd") != null)
		{
			Ikey.setD(fds.getArray(issuerNumber, "Kd"));
			Ikey.setP(fds.getArray(issuerNumber, "Kp"));
			Ikey.setQ(fds.getArray(issuerNumber, "Kq"));
			Ikey.setDP(fds.getArray(issuerNumber, "K1"));
			Ikey.setDQ(fds.getArray(issuerNumber, "K2"));
			Ikey.setInverseQ(fds.getArray(issuerNumber, "Ki"));
		}
		return Ikey.prepareProvider();
	}

	[return: MarshalAs(UnmanagedType.U1)]
	private bool makeCertRevoList(privatekey Ikey, asn1 retChild)
	{
		byte[] hash;
		bool flag;
		asn1 tbsCertList = new asn1();
		if (this.makeBasic(Ikey, tbsCertList))
		{
			tbsCertList.getSize();
			int algorithm = this.valueSignatureAlgorithm;
			switch (algorithm)
			{
				case 1:
				{
					System.Security.Cryptography.SHA1CryptoServiceProvider sha1 = new System.Security.Cryptography.SHA1CryptoServiceProvider();
					hash = sha1.ComputeHash(tbsCertList.getByte());
					if (sha1 != null)
					{
						sha1.Dispose();
					}
					break;
				}
				case 2:
				{
					System.Security.Cryptography.SHA256Managed sha256 = new System.Security.Cryptography.SHA256Managed();
					hash = sha256.ComputeHash(tbsCertList.getByte());
					if (sha256 != null)
					{
						sha256.Dispose();
					}
					break;
				}
				case 3:
				{
					System.Security.Cryptography.SHA384Managed sha384 = new System.Security.Cryptography.SHA384Managed();
					hash = sha384.ComputeHash(tbsCertList.getByte());
					if (sha384 != null)
					{
						sha384.Dispose();
					}
					break;
				}
				default:
				{
					// Value 5 passes a one-byte zero array to getSignHash instead of a digest. Any
					// other value outside 1 to 3, including 4 and 0, uses SHA-512.
					if (algorithm == 5)
					{
						hash = new byte[1];
						hash[0] = 0;
					}
					else
					{
						System.Security.Cryptography.SHA512Managed sha512 = new System.Security.Cryptography.SHA512Managed();
						hash = sha512.ComputeHash(tbsCertList.getByte());
						if (sha512 != null)
						{
							sha512.Dispose();
						}
					}
					break;
				}
			}
			byte[] signHash = Ikey.getSignHash(hash);
			if (signHash != null)
			{
				asn1 signatureValue = new asn1();
				signatureValue.setBitString(0, signHash);
				asn1 signatureAlgorithm = new asn1();
				// The outer algorithm identifier is built from "sg" by the same method as the one
				// inside tbsCertList, so the two match.
				this.makeSignatureAlgorithm(Ikey, signatureAlgorithm);
				retChild.setSequence(tbsCertList, signatureAlgorithm, signatureValue);
				fds.stackElementArray("CR", retChild.getByte());
				if (signatureAlgorithm != null)
				{
					signatureAlgorithm.Dispose();
				}
				if (signatureValue != null)
				{
					signatureValue.Dispose();
				}
				flag = true;
			}
			else
			{
				Module1.errorMessage(3805, "失効リストの署名に失敗しました。");
				Module1.errorMessage2("署名結果が想定外です。");
				errCode = 3805;
				flag = false;
			}
		}
		else
		{
			flag = false;
		}
		if (tbsCertList != null)
		{
			tbsCertList.Dispose();
		}
		return flag;
	}

	[return: MarshalAs(UnmanagedType.U1)]
	private bool makeBasic(privatekey Ikey, asn1 retChild)
	{
		asn1 version = new asn1();
		asn1 signatureAlgorithm = new asn1();
		asn1 issuer = new asn1();
		asn1 thisUpdate = new asn1();
		asn1 nextUpdate = new asn1();
		asn1 revokedCertificates = new asn1();
		asn1 keyIdentifier = new asn1();
		asn1 authorityCertIssuer = new asn1();
		asn1 authorityCertSerial = new asn1();
		asn1 authorityKeyExtension = new asn1();
		asn1 crlExtensions = new asn1();
		asn1 crlNumberExtension = new asn1();
		// An INTEGER of 1 encodes X.509 version 2.
		version.setInteger(1);
		this.makeSignatureAlgorithm(Ikey, signatureAlgorithm);
		byte[] subject = fds.getSubject(issuerNumber);
		issuer.setChar(subject);
		// Local time minus nine hours, so the clock is treated as JST when it is converted to UTC.
		// The fixed nextUpdate gets the same shift.
		thisUpdate.setUTCTime(DateTime.Now.AddHours(-9));
		nextUpdate.setUTCTime(Convert.ToDateTime("2049/12/31 00:00:00").AddHours(-9));
		if (!this.makeSubject(revokedCertificates))
		{
			return false;
		}
		// The key identifier is optional. With no "sk" bytes it is disposed and set to null, and
		// the two-element sequence below is used instead.
		byte[] subjectKeyIdentifier = fds.getArray(issuerNumber, "sk");
		if (subjectKeyIdentifier != null && subjectKeyIdentifier.Length > 0)
		{
			keyIdentifier.setCS80(subjectKeyIdentifier);
		}
		else
		{
			if (keyIdentifier != null)
			{
				keyIdentifier.Dispose();
			}
			keyIdentifier = null;
		}
		// The issuer name is wrapped twice, first by setCSA4 and then by setCSA1, to form the
		// authority certificate issuer field.
		asn1 directoryName = new asn1();
		directoryName.setCSA4(issuer.getByte());
		authorityCertIssuer.setCSA1(directoryName.getByte());
		if (directoryName != null)
		{
			directoryName.Dispose();
		}
		// A missing or non-positive "sm" falls back to the authority's own serial number.
		long serialNumber = fds.getInt64(issuerNumber, "sm");
		if (serialNumber <= 0)
		{
			serialNumber = issuerNumber;
		}
		// Serial bytes are big-endian, one byte per two hex digits rounded up: 0x1234 has 4 digits
		// and gives {0x12, 0x34}; 0x123 has 3 digits, (3+1)/2 = 2 bytes, and gives {0x01, 0x23}.
		// A first byte of 0x80 or more gets one 0x00 before it, so 0xC351 gives {0x00, 0xC3, 0x51}.
		int length = (serialNumber.ToString("x").Length + 1) / 2;
		if ((serialNumber >> (length * 8 - 1)) != 0) length++;
		byte[] serialBytes = new byte[length];
		// Fills the array from its last byte backward, taking the low eight bits each time, so any
		// padding byte at index 0 stays 0.
		for (int i = length - 1; i >= 0; i = i + -1)
		{
			serialBytes[i] = (byte)(serialNumber % 256);
			serialNumber = serialNumber / 256;
		}
		authorityCertSerial.setCS82(serialBytes);
		asn1 authorityKeyOid = new asn1();
		asn1 authorityKeyValue = new asn1();
		asn1 authorityKeySequence = new asn1();
		if (keyIdentifier != null)
		{
			authorityKeySequence.setSequence(keyIdentifier, authorityCertIssuer, authorityCertSerial);
		}
		else
		{
			authorityKeySequence.setSequence(authorityCertIssuer, authorityCertSerial);
		}
		authorityKeyValue.setOctetString(authorityKeySequence.getByte());
		authorityKeyOid.setOID("2.5.29.35");
		authorityKeyExtension.setSequence(authorityKeyOid, authorityKeyValue);
		if (authorityKeySequence != null)
		{
			authorityKeySequence.Dispose();
		}
		if (authorityKeyValue != null)
		{
			authorityKeyValue.Dispose();
		}
		if (authorityKeyOid != null)
		{
			authorityKeyOid.Dispose();
		}
		asn1 crlNumber = new asn1();
		asn1 crlNumberValue = new asn1();
		asn1 crlNumberOid = new asn1();
		asn1 crlNumberCritical = new asn1();
		crlNumber.setInteger(21000101000000);
		crlNumberValue.setOctetString(crlNumber.getByte());
		crlNumberOid.setOID("2.5.29.20");
		crlNumberCritical.setBoolean(true);
		crlNumberExtension.setSequence(crlNumberOid, crlNumberCritical, crlNumberValue);
		if (crlNumberCritical != null)
		{
			crlNumberCritical.Dispose();
		}
		if (crlNumberOid != null)
		{
			crlNumberOid.Dispose();
		}
		if (crlNumberValue != null)
		{
			crlNumberValue.Dispose();
		}
		if (crlNumber != null)
		{
			crlNumber.Dispose();
		}
		asn1 extensionSequence = new asn1();
		extensionSequence.setSequence(authorityKeyExtension, crlNumberExtension);
		// Both extensions go into one sequence, which setCSA0 wraps before it joins the body.
		crlExtensions.setCSA0(extensionSequence.getByte());
		if (extensionSequence != null)
		{
			extensionSequence.Dispose();
		}
		retChild.setSequence(version, signatureAlgorithm, issuer, thisUpdate, nextUpdate, revokedCertificates, crlExtensions);
		if (version != null)
		{
			version.Dispose();
		}
		if (signatureAlgorithm != null)
		{
			signatureAlgorithm.Dispose();
		}
		if (issuer != null)
		{
			issuer.Dispose();
		}
		if (thisUpdate != null)
		{
			thisUpdate.Dispose();
		}
		if (nextUpdate != null)
		{
			nextUpdate.Dispose();
		}
		if (revokedCertificates != null)
		{
			revokedCertificates.Dispose();
		}
		if (crlExtensions != null)
		{
			crlExtensions.Dispose();
		}
		if (authorityKeyExtension != null)
		{
			authorityKeyExtension.Dispose();
		}
		if (keyIdentifier != null)
		{
			keyIdentifier.Dispose();
		}
		if (authorityCertIssuer != null)
		{
			authorityCertIssuer.Dispose();
		}
		if (authorityCertSerial != null)
		{
			authorityCertSerial.Dispose();
		}
		if (crlNumberExtension != null)
		{
			crlNumberExtension.Dispose();
		}
		return true;
	}

	[return: MarshalAs(UnmanagedType.U1)]
	private bool makeSignatureAlgorithm(privatekey Ikey, asn1 retChild)
	{
		string signatureName = fds.getString(issuerNumber, "sg");
		asn1 algorithmOid = new asn1();
		asn1 parameters = new asn1();
		if (signatureName == "SHA-1")
		{
			algorithmOid.setOID("1.2.840.113549.1.1.5");
		}
		else if (signatureName == "SHA-256")
		{
			algorithmOid.setOID("1.2.840.113549.1.1.11");
		}
		else if (signatureName == "SHA-384")
		{
			algorithmOid.setOID("1.2.840.113549.1.1.12");
		}
		else if (signatureName == "SHA-224")
		{
			algorithmOid.setOID("1.2.840.113549.1.1.14");
		}
		else if (signatureName == "SHA-512")
		{
			algorithmOid.setOID("1.2.840.113549.1.1.13");
		}
		else
		{
			algorithmOid.setOID("1.2.840.113549.1.1.5");
		}
		parameters.setNull();
		retChild.setSequence(algorithmOid, parameters);
		if (parameters != null)
		{
			parameters.Dispose();
		}
		if (algorithmOid != null)
		{
			algorithmOid.Dispose();
		}
		return true;
	}

	[return: MarshalAs(UnmanagedType.U1)]
	private bool makeSubject(asn1 retChild)
	{
		long count;
		bool flag;
		long[] serialNumberList = fds.getSerialNumberList();
		if (serialNumberList != null)
		{
			int length = serialNumberList.Length;
			if (length != 0)
			{
				// Sized for the whole list, but only the first count slots are filled, in list
				// order.
				asn1[] entries = new asn1[length];
				count = 0;
				for (long i = 0; i < serialNumberList.Length; i++)
				{
					// An exception for one certificate, such as an unparsable "na" date, ends the
					// list with an error, so that no certificate is left out of it.
					try
					{
						if (fds.getInt64(serialNumberList[(int)i], "is") == issuerNumber)
						{
							string text = fds.getString(serialNumberList[(int)i], "na");
							if (!string.IsNullOrEmpty(text))
							{
								DateTime notAfter = Convert.ToDateTime(text);
								text = fds.getString(serialNumberList[(int)i], "nt");
								if (!string.IsNullOrEmpty(text) && text == "JST")
								{
									notAfter = notAfter.AddHours(-9);
								}
								DateTime now = DateTime.Now;
								// Expired certificates are left out: an "na" of yesterday is
								// skipped, while one of next year is listed.
								if (notAfter >= now)
								{
									int entryIndex = (int)count;
									entries[entryIndex] = new asn1();
									asn1 userCertificate = new asn1();
									userCertificate.setInteger(serialNumberList[(int)i]);
									asn1 revocationDate = new asn1();
									revocationDate.setUTCTime(DateTime.Now);
									asn1 reasonCode = new asn1();
									asn1 reasonValue = new asn1();
									asn1 reasonOid = new asn1();
									asn1 reasonExtension = new asn1();
									asn1 entryExtensions = new asn1();
									// Every entry gets enumerated value 3 under reason code OID
									// 2.5.29.21.
									reasonCode.setEnumerated(3);
									reasonValue.setOctetString(reasonCode.getByte());
									reasonOid.setOID("2.5.29.21");
									reasonExtension.setSequence(reasonOid, reasonValue);
									entryExtensions.setSequence(reasonExtension);
									entries[entryIndex].setSequence(userCertificate, revocationDate, entryExtensions);
									if (entryExtensions != null)
									{
										entryExtensions.Dispose();
									}
									if (reasonExtension != null)
									{
										reasonExtension.Dispose();
									}
									if (reasonOid != null)
									{
										reasonOid.Dispose();
									}
									if (reasonValue != null)
									{
										reasonValue.Dispose();
									}
									if (reasonCode != null)
									{
										reasonCode.Dispose();
									}
									if (revocationDate != null)
									{
										revocationDate.Dispose();
									}
									if (userCertificate != null)
									{
										userCertificate.Dispose();
									}
									count = count + 1;
								}
							}
						}
					}
					catch (Exception exception)
					{
						Module1.errorMessage(20115, "失効リストに載せる証明書の読み込みに失敗しました。");
						Module1.errorMessage2(serialNumberList[(int)i].ToString() + "は無効です。");
						Module1.errorMessage2(exception.Message);
						flag = false;
						return flag;
					}
				}
				if (count != 0)
				{
					long totalSize = 0;
					long sizeIndex = 0;
					if (0 < count)
					{
						do
						{
							// Sums the encoded sizes so the entries can be joined in one buffer.
							// For entries of 30 and 32 bytes, the buffer is 62 bytes and the
							// second entry is copied at offset 30.
							totalSize = totalSize + entries[(int)sizeIndex].getSize();
							sizeIndex = sizeIndex + 1;
						}
						while (sizeIndex < count);
						if (totalSize <= 0)
						{
							Module1.infoMessage("作成する失効リストには、失効すべき証明書がありません。");
							flag = true;
							return flag;
						}
						byte[] entryBytes = new byte[totalSize];
						long offset = 0;
						long copyIndex = 0;
						do
						{
							int entryIndex = (int)copyIndex;
							Array.ConstrainedCopy(entries[entryIndex].getByte(), 0, entryBytes, (int)offset, (int)entries[entryIndex].getSize());
							offset = offset + entries[entryIndex].getSize();
							copyIndex = copyIndex + 1;
						}
						while (copyIndex < count);
						// The joined entries become the content of one sequence, which fills the
						// revokedCertificates field.
						retChild.setSequence(entryBytes);
						flag = true;
						return flag;
					}
					Module1.infoMessage("作成する失効リストには、失効すべき証明書がありません。");
					flag = true;
					return flag;
				}
				Module1.infoMessage("作成する失効リストには、失効すべき証明書がありません。");
				flag = true;
				return flag;
			}
		}
		flag = false;
		return flag;
	}

	[return: MarshalAs(UnmanagedType.U1)]
	private bool outCertRevoList(asn1 asn1Crl)
	{
		bool flag;
		try
		{
			FileStream fileStream = new FileStream(string.Concat("./CA_", issuerNumber.ToString(), "_compromise.crl"), FileMode.Create);
			BinaryWriter binaryWriter = new BinaryWriter(fileStream);
			binaryWriter.Write(asn1Crl.getByte());
			fileStream.Close();
			if (binaryWriter != null)
			{
				binaryWriter.Dispose();
			}
			if (fileStream != null)
			{
				fileStream.Dispose();
			}
			flag = true;
		}
		catch (Exception exception)
		{
			errCode = 3805;
			Module1.errorMessage(3805, "失効リストファイルの作成に失敗しました。");
			Module1.errorMessage2(exception.Message);
			flag = false;
		}
		return flag;
	}

	/// <summary>
	/// Holds no resources of its own. Dispose() calls it and then suppresses finalization.
	/// </summary>
	protected virtual void Dispose([MarshalAs(UnmanagedType.U1)] bool A_0)
	{
	}

	public void Dispose()
	{
		this.Dispose(true);
		GC.SuppressFinalize(this);
	}
}
