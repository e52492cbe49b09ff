/*
 * Checks an RSA signature over UTF-8 text, hashed with SHA-256, against a public key built from
 * base64 literals. The base64 helpers strip and restore '=' padding, so signatures travel unpadded
 * and are padded again before decoding.
 */
using System;
using System.Security.Cryptography;
using System.Text;

internal static class SignatureVerifier
{
    private static RSAParameters PublicKey {
        get {
            RSAParameters publicKey = new RSAParameters
            {
                Modulus = FromBase64Padded(""),
                Exponent = FromBase64Padded("AQAB")
            };

            return publicKey;
        }
    }

    /// <summary>
    /// Verify Signature
    /// </summary>
    /// <param name="hash">Signed text</param>
    /// <param name="signature">Unpadded base64 signature that was generated with the private key</param>
    /// <returns>True/false</returns>
    public static bool VerifySignature(string hash, string signature)
    {
        using (var publicSigner = new RSACryptoServiceProvider())
        {
            publicSigner.ImportParameters(PublicKey);
            // The signature is re-padded first; invalid base64 throws FormatException instead of
            // returning false.
            return publicSigner.VerifyData(Encoding.UTF8.GetBytes(hash), "SHA256", FromBase64Padded(signature));
        }
    }
    public static string ToBase64Unpadded(byte[] messageBytes)
    {
        // Standard base64 ends in zero to two '=' characters, and all of them are removed.
        string messageBytes2 = Convert.ToBase64String(messageBytes).TrimEnd('=');
        return messageBytes2;
    }
    public static byte[] FromBase64Padded(string messageBytes2)
    {
        if (string.IsNullOrEmpty(messageBytes2))
        {
            // Null or empty input yields an empty array rather than throwing.
            return new byte[0];
        }
        if (messageBytes2.Length % 4 != 0)
        {
            // For example, a 6-character input gets 4 - 2 = 2 '=' characters, reaching length 8.
            int padding = 4 - (messageBytes2.Length % 4);
            messageBytes2 += new string('=', padding);
        }

        byte[] messageBytes = Convert.FromBase64String(messageBytes2);
        return messageBytes;
    }
}
