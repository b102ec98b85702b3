/*
 * Runs parameterised and raw SQL against the SQLite database named by the localIl2ConnString
 * connection string, and also provides static hashing and layered encryption helpers. Most
 * database methods come in pairs. The plain form opens a fresh connection in a using block for one
 * statement. The form ending in In runs on the instance's current conn without opening or closing
 * it, so a caller calls open(), issues several In calls, then calls close(). The encryption
 * helpers derive sub-keys from the static Key and Vector arrays and chain AES, DES and RC2 passes,
 * with each pass carrying the previous ciphertext as Base64 text.
 */
using System;
using System.Collections.Generic;
using System.Configuration;
using System.Data;
using System.Data.SQLite;
using System.IO;
using System.Linq;
using System.Security.Cryptography;
using System.Text;

namespace CommonLib.DataAccessLayer
{
    public class DatabaseLocal
    {
        /// <summary>
        /// Read once, when the type is first used; if the config entry is missing, the indexer
        /// returns null and the type initializer throws, so no member of this class can be used.
        /// </summary>
        public static string connString = ConfigurationManager.ConnectionStrings["localIl2ConnString"].ConnectionString;
        /// <summary>
        /// Shared by both method families: the plain methods overwrite it with the connection they
        /// dispose, and the In methods and insertUpdateDictionary use whatever it currently holds.
        /// </summary>
        private SQLiteConnection conn;

        /// <summary>
        /// Only creates the connection object; nothing is opened until open() or a plain method
        /// runs.
        /// </summary>
        public DatabaseLocal()
        {
            conn = new SQLiteConnection(connString);
        }

        public DataTable queryCommand(string sqlStr, string[] args)
        {
            SQLiteCommand command = new SQLiteCommand(sqlStr);
            for (int i = 0; i < args.Length; i++)
            {
                command.Parameters.AddWithValue("@param" + i, args[i]);
            }

            // A statement counts as a query only when its text begins, ignoring case, with SELECT
            // or (SELECT. Anything else, including text with leading whitespace, is executed as a
            // non-query and the method returns null.
            if (sqlStr.ToUpperInvariant().StartsWith("SELECT") || sqlStr.ToUpperInvariant().StartsWith("(SELECT"))
            {
                DataTable data = new DataTable();
                // Assigning the using variable to the field means conn is disposed when the block
                // ends; a later open() notices this and builds a new connection.
                using (conn = new SQLiteConnection(connString))
                {
                    open();
                    command.Connection = conn;
                    SQLiteDataAdapter adapter = new SQLiteDataAdapter(command);
                    adapter.Fill(data);
                }
                return data;
            }
            else
            {
                using (conn = new SQLiteConnection(connString))
                {
                    open();
                    command.Connection = conn;
                    command.ExecuteNonQuery();
                }
            }
            return null;
        }

        /// <summary>
        /// Same split as queryCommand, but it runs on conn as it stands, so open() must already
        /// have been called on this instance.
        /// </summary>
        public DataTable queryCommandIn(string sqlStr, string[] args)
        {
            SQLiteCommand command = new SQLiteCommand(sqlStr);
            for (int i = 0; i < args.Length; i++)
            {
                command.Parameters.AddWithValue("@param" + i, args[i]);
            }
            command.Connection = conn;

            if (sqlStr.ToUpperInvariant().StartsWith("SELECT") || sqlStr.ToUpperInvariant().StartsWith("(SELECT"))
            {
                SQLiteDataAdapter adapter = new SQLiteDataAdapter(command);
                DataTable data = new DataTable();
                adapter.Fill(data);
                return data;
            }
            else
            {
                command.ExecuteNonQuery();
            }
            return null;
        }

        /// <summary>
        /// Returns the affected-row count reported by ExecuteNonQuery; -1 stays only if execution
        /// never assigns it, since an exception propagates.
        /// </summary>
        public int nonQueryCommand(string sqlStr, string[] args)
        {
            int result = -1;
            SQLiteCommand command = new SQLiteCommand(sqlStr);
            for (int i = 0; i < args.Length; i++)
            {
                command.Parameters.AddWithValue("@param" + i, args[i]);
            }
            using (conn = new SQLiteConnection(connString))
            {
                open();
                command.Connection = conn;
                result = command.ExecuteNonQuery();
            }
            return result;
        }

        /// <summary>
        /// Runs on the already opened conn; the caller owns opening and closing it.
        /// </summary>
        public int nonQueryCommandIn(string sqlStr, string[] args)
        {
            SQLiteCommand command = new SQLiteCommand(sqlStr);
            for (int i = 0; i < args.Length; i++)
            {
                command.Parameters.AddWithValue("@param" + i, args[i]);
            }
            command.Connection = conn;
            return command.ExecuteNonQuery();
        }

        public int insertCommand(string sqlStr, string[] args)
        {
            int result = -1;
            SQLiteCommand command = new SQLiteCommand(sqlStr + " SELECT last_insert_rowid();");
            for (int i = 0; i < args.Length; i++)
            {
                command.Parameters.AddWithValue("@param" + i, args[i]);
            }
            using (conn = new SQLiteConnection(connString))
            {
                open();
                command.Connection = conn;
                // The rowid comes back as a 64-bit value and is converted through its string form
                // to a 32-bit int.
                result = int.Parse(command.ExecuteScalar().ToString());
            }
            return result;
        }

        /// <summary>
        /// Same appended rowid query as insertCommand, executed on the caller-opened conn.
        /// </summary>
        public int insertCommandIn(string sqlStr, string[] args)
        {
            SQLiteCommand command = new SQLiteCommand(sqlStr + " SELECT last_insert_rowid();");
            for (int i = 0; i < args.Length; i++)
            {
                command.Parameters.AddWithValue("@param" + i, args[i]);
            }
            command.Connection = conn;
            int result = int.Parse(command.ExecuteScalar().ToString());
            return result;
        }

        /// <summary>
        /// Returns null both for a non-SELECT statement, which is never executed here, and when the
        /// query yields no row.
        /// </summary>
        public string queryCommandScalar(string sqlStr, string[] args)
        {
            if (sqlStr.ToUpperInvariant().StartsWith("SELECT") || sqlStr.ToUpperInvariant().StartsWith("(SELECT"))
            {
                string result = null;
                SQLiteCommand command = new SQLiteCommand(sqlStr);
                for (int i = 0; i < args.Length; i++)
                {
                    command.Parameters.AddWithValue("@param" + i, args[i]);
                }
                using (conn = new SQLiteConnection(connString))
                {
                    open();
                    command.Connection = conn;
                    object rawResult = command.ExecuteScalar();
                    // ExecuteScalar gives null for no rows; a SQL NULL arrives as DBNull, whose
                    // ToString yields an empty string, so callers can tell the two cases apart.
                    if (rawResult != null)
                    {
                        result = rawResult.ToString();
                    }
                }
                return result;
            }
            return null;
        }

        /// <summary>
        /// Scalar variant on the caller-opened conn; non-SELECT text returns null without touching
        /// the database.
        /// </summary>
        public string queryCommandScalarIn(string sqlStr, string[] args)
        {
            if (sqlStr.ToUpperInvariant().StartsWith("SELECT") || sqlStr.ToUpperInvariant().StartsWith("(SELECT"))
            {
                string result = null;
                SQLiteCommand command = new SQLiteCommand(sqlStr);
                for (int i = 0; i < args.Length; i++)
                {
                    command.Parameters.AddWithValue("@param" + i, args[i]);
                }
                command.Connection = conn;
                object rawResult = command.ExecuteScalar();
                if (rawResult != null)
                {
                    result = rawResult.ToString();
                }
                return result;
            }
            return null;
        }

        /// <summary>
        /// Dictionary keys serve as both column names and parameter names, so each key must be a
        /// valid identifier. Without conditions it builds an INSERT; with them it builds an UPDATE
        /// whose WHERE text is inserted verbatim.
        /// </summary>
        public void insertUpdateDictionary(string tableName, Dictionary<string, object> data, string conditions = null)
        {
            string sqlStr = "";
            SQLiteCommand command;
            if (conditions == null)
            {
                string cols = string.Join(",", data.Keys);
                // For example, keys name and age give "INSERT INTO t(name,age)
                // VALUES(@name,@age);".
                string vals = string.Join(",", data.Keys.Select(x => "@" + x));
                sqlStr = "INSERT INTO " + tableName + "(" + cols + ") VALUES(" + vals + ");";
            }
            else
            {
                // With the same keys and conditions "id=5", this gives "UPDATE t SET name=
                // @name,age= @age WHERE id=5;".
                string values = string.Join(",", data.Select(x => x.Key + "= @" + x.Key));
                sqlStr = "UPDATE " + tableName + " SET " + values + " WHERE " + conditions + ";";
            }

            if (sqlStr == "")
            {
                return;
            }
            command = new SQLiteCommand(sqlStr);
            foreach (var item in data)
            {
                // Values keep their original object types here, unlike the positional methods,
                // which bind strings.
                command.Parameters.AddWithValue("@" + item.Key, item.Value);
            }

            try
            {
                // Uses open() on the shared conn rather than a using block, so a connection
                // disposed by a plain method is replaced before use.
                open();
                command.Connection = conn;
                command.ExecuteNonQuery();
            }
            finally
            {
                // Runs even when execution throws, so the connection does not stay open after a
                // failed statement.
                close();
            }
        }

        /// <summary>
        /// Takes SQL with no parameters; the same SELECT prefix rule decides between filling a
        /// table and executing the text.
        /// </summary>
        public DataTable query(string sqlStr)
        {
            if (sqlStr.ToUpperInvariant().StartsWith("SELECT") || sqlStr.ToUpperInvariant().StartsWith("(SELECT"))
            {
                DataTable data = new DataTable();
                using (conn = new SQLiteConnection(connString))
                {
                    open();
                    // The adapter is given the open connection, so Fill leaves it open and the
                    // using block closes it.
                    SQLiteDataAdapter adapter = new SQLiteDataAdapter(sqlStr, conn);
                    adapter.Fill(data);
                }
                return data;
            }
            else
            {
                using (conn = new SQLiteConnection(connString))
                {
                    open();
                    SQLiteCommand command = new SQLiteCommand(sqlStr, conn);
                    command.ExecuteNonQuery();
                }
            }
            return null;
        }

        /// <summary>
        /// Runs on the caller-opened conn and uses the same prefix rule as query.
        /// </summary>
        public DataTable queryIn(string sqlStr)
        {
            if (sqlStr.ToUpperInvariant().StartsWith("SELECT") || sqlStr.ToUpperInvariant().StartsWith("(SELECT"))
            {
                SQLiteDataAdapter adapter = new SQLiteDataAdapter(sqlStr, conn);
                DataTable data = new DataTable();
                adapter.Fill(data);
                return data;
            }
            else
            {
                SQLiteCommand command = new SQLiteCommand(sqlStr, conn);
                command.ExecuteNonQuery();
            }
            return null;
        }

        /// <summary>
        /// Executes any statement text, with no prefix check, and returns the affected-row count.
        /// </summary>
        public int nonQueryUpdate(string sqlStr)
        {
            int result = -1;
            using (conn = new SQLiteConnection(connString))
            {
                open();
                SQLiteCommand command = new SQLiteCommand(sqlStr, conn);
                result = command.ExecuteNonQuery();
            }
            return result;
        }

        /// <summary>
        /// Unparameterised non-query on the caller-opened conn.
        /// </summary>
        public int nonQueryUpdateIn(string sqlStr)
        {
            SQLiteCommand command = new SQLiteCommand(sqlStr, conn);
            return command.ExecuteNonQuery();
        }

        /// <summary>
        /// Returns null for non-SELECT text and for an empty result; a SQL NULL becomes an empty
        /// string.
        /// </summary>
        public string queryScalar(string sqlStr)
        {
            if (sqlStr.ToUpperInvariant().StartsWith("SELECT") || sqlStr.ToUpperInvariant().StartsWith("(SELECT"))
            {
                string result = null;
                using (conn = new SQLiteConnection(connString))
                {
                    open();
                    SQLiteCommand command = new SQLiteCommand(sqlStr, conn);
                    object rawResult = command.ExecuteScalar();

                    if (rawResult != null)
                    {
                        result = rawResult.ToString();
                    }
                }
                return result;
            }
            return null;
        }

        /// <summary>
        /// Scalar lookup on the caller-opened conn with the same null and empty-string results as
        /// queryScalar.
        /// </summary>
        public string queryScalarIn(string sqlStr)
        {
            if (sqlStr.ToUpperInvariant().StartsWith("SELECT") || sqlStr.ToUpperInvariant().StartsWith("(SELECT"))
            {
                string result = null;
                SQLiteCommand command = new SQLiteCommand(sqlStr, conn);
                object rawResult = command.ExecuteScalar();
                if (rawResult != null)
                {
                    result = rawResult.ToString();
                }
                return result;
            }
            return null;
        }

        /// <summary>
        /// Ends a sequence of In calls started with open().
        /// </summary>
        public void close()
        {
            conn.Close();
        }

        /// <summary>
        /// Opens conn. After a plain method has disposed it, Open throws ObjectDisposedException,
        /// and the catch creates and opens a new connection from connString instead.
        /// </summary>
        public void open()
        {
            try
            {
                conn.Open();
            }
            catch (ObjectDisposedException)
            {
                conn = new SQLiteConnection(connString);
                conn.Open();
            }
        }

        /// <summary>
        /// Holds 32 bytes, but the helpers below use only slices of it: bytes 16–31 as a 16-byte
        /// key and bytes 24–31 as an 8-byte key.
        /// </summary>
        private static byte[] Key = new byte[32] { 0x01, 0x02, 0x03, 0x04, 0x05, 0x06, 0x07, 0x08, 0x09, 0x0A,
        0x0B ,0x0C, 0x0D, 0x0E, 0x0F, 0x10, 0x11, 0x12, 0x13, 0x14,
        0x15 ,0x16, 0x17, 0x18, 0x19, 0x1A, 0x1B, 0x1C, 0x1D, 0x1E,
        0x1F , 0x20};

        /// <summary>
        /// Holds 16 bytes: the whole array serves as the AES IV and bytes 8–15 as the 8-byte IV for
        /// DES and RC2.
        /// </summary>
        private static byte[] Vector = new byte[16] { 0x01, 0x02, 0x03, 0x04, 0x05, 0x06, 0x07, 0x08,
        0x09, 0x0A, 0x0B, 0x0C, 0x0D, 0x0E, 0x0F, 0x10 };


        /// <summary>
        /// Returns 32 uppercase hex characters, two for each of the 16 hash bytes.
        /// </summary>
        public static string GenerateMd5(string input)
        {
            // Use input string to calculate MD5 hash
            MD5 md5 = System.Security.Cryptography.MD5.Create();
            // ASCII encoding maps every non-ASCII character to '?', so inputs that differ only in
            // such characters hash the same.
            byte[] inputBytes = System.Text.Encoding.ASCII.GetBytes(input);
            byte[] hashBytes = md5.ComputeHash(inputBytes);

            // Convert the byte array to hexadecimal string
            StringBuilder sb = new StringBuilder();
            for (int i = 0; i < hashBytes.Length; i++)
            {
                // The X2 format pads each byte to two digits, so 0x0A becomes "0A" and the output
                // length stays fixed.
                sb.Append(hashBytes[i].ToString("X2"));
            }
            return sb.ToString();
        }

        /// <summary>
        /// Applies four passes: AES, DES, RC2, then AES again. Each pass after the first encrypts
        /// the Base64 text of the previous pass's bytes, and the final bytes are returned as
        /// Base64. DecryptString undoes the passes in reverse order.
        /// </summary>
        public static string EncryptToString(string TextValue)
        {
            //Used to copy the Key and IV
            byte[] TmpKey = new byte[8];
            byte[] TmpIV = new byte[8];
            byte[] Upto32 = new byte[16];
            string cipherStringB64 = null;

            // The 8-byte DES key comes from offset 24, the 16-byte key shared by AES and RC2 comes
            // from offset 16, and the 8-byte IV comes from offset 8 of Vector.
            Array.Copy(Key, 24, TmpKey, 0, 8);
            Array.Copy(Key, 16, Upto32, 0, 16);
            Array.Copy(Vector, 8, TmpIV, 0, 8);
            try
            {
                // An empty or null TextValue makes EncryptAes throw, which the catch turns into a
                // null result.
                byte[] cipherDataAes = EncryptAes(TextValue, Upto32, Vector);
                byte[] cipherDataDes = EncryptDes(Convert.ToBase64String(cipherDataAes), TmpKey, TmpIV);
                byte[] cipherData3a = EncryptRc2(Convert.ToBase64String(cipherDataDes), Upto32, TmpIV);
                byte[] cipherData3 = EncryptAes(Convert.ToBase64String(cipherData3a), Upto32, Vector);

                cipherStringB64 = Convert.ToBase64String(cipherData3);
            }
            catch
            {
                // Any exception from any pass, including bad arguments, is reported only as null.
                return null;
            }
            return cipherStringB64;
        }

        /// <summary>
        /// Reverses EncryptToString with the same derived keys. It returns null on any failure,
        /// such as text that is not Base64, a wrong key or corrupted padding.
        /// </summary>
        public static string DecryptString(string EncryptedValue)
        {

            //Used to copy the Key and IV
            byte[] TmpKey = new byte[8];
            byte[] TmpIV = new byte[8];
            byte[] Upto32 = new byte[16];
            string DecryptedString = null;

            Array.Copy(Key, 24, TmpKey, 0, 8);
            Array.Copy(Key, 16, Upto32, 0, 16);
            Array.Copy(Vector, 8, TmpIV, 0, 8);

            try
            {
                // Order matters: the outer AES layer comes off first, then RC2, then DES, then the
                // inner AES layer, each step decoding the Base64 text produced by the step before.
                DecryptedString = DecryptAes(Convert.FromBase64String(EncryptedValue), Upto32, Vector);
                DecryptedString = DecryptRc2(Convert.FromBase64String(DecryptedString), Upto32, TmpIV);
                DecryptedString = DecryptDes(Convert.FromBase64String(DecryptedString), TmpKey, TmpIV);
                DecryptedString = DecryptAes(Convert.FromBase64String(DecryptedString), Upto32, Vector);
            }
            catch
            {
                return null;
            }
            return DecryptedString;

        }
        /// <summary>
        /// Encrypts the string's UTF-8 bytes with AES in the default CBC mode with PKCS7 padding.
        /// Key must be 16, 24 or 32 bytes and IV 16 bytes; other lengths make the setters throw.
        /// </summary>
        public static byte[] EncryptAes(string plainText, byte[] Key, byte[] IV)
        {
            if (plainText == null || plainText.Length <= 0)
            {
                throw new ArgumentNullException("plainText");
            }

            if (Key == null || Key.Length == 0)
            {
                throw new ArgumentNullException("Key");
            }
            if (IV == null || IV.Length == 0)
            {
                throw new ArgumentNullException("Key");
            }

            using (AesManaged aesManaged = new AesManaged())
            {
                // Setting Key afterwards resizes KeySize to match the array's length, so a 32-byte
                // key still works despite this line.
                aesManaged.KeySize = 128;
                aesManaged.Key = Key;
                aesManaged.IV = IV;


                ICryptoTransform encryptor = aesManaged.CreateEncryptor(aesManaged.Key, aesManaged.IV);


                using (MemoryStream memoryStream = new MemoryStream())
                {
                    using (CryptoStream cryptoStream = new CryptoStream((Stream)memoryStream, encryptor, CryptoStreamMode.Write))
                    {
                        // Disposing the writer also closes the crypto stream, which writes the
                        // final padded block; reading the memory stream before this block ends
                        // would lose that block.
                        using (StreamWriter streamWriter = new StreamWriter((Stream)cryptoStream))
                        {
                            streamWriter.Write(plainText);
                        }
                        // ToArray still works on the closed MemoryStream, so the full ciphertext
                        // is returned.
                        return memoryStream.ToArray();
                    }
                }
            }

        }

        /// <summary>
        /// Reverses EncryptAes. A wrong key or IV usually fails at padding removal with a
        /// CryptographicException instead of returning garbage.
        /// </summary>
        public static string DecryptAes(byte[] cipherText, byte[] Key, byte[] IV)
        {

            if (cipherText == null || cipherText.Length == 0)
            {
                throw new ArgumentNullException("cipherText");
            }
            if (Key == null || Key.Length == 0)
            {
                throw new ArgumentNullException("Key");
            }
            if (IV == null || IV.Length == 0)
            {
                throw new ArgumentNullException("Key");
            }

            using (AesManaged aesManaged = new AesManaged())
            {
                aesManaged.KeySize = 128;
                aesManaged.Key = Key;
                aesManaged.IV = IV;
                ICryptoTransform decryptAes = aesManaged.CreateDecryptor(aesManaged.Key, aesManaged.IV);

                using (MemoryStream memoryStream = new MemoryStream(cipherText))
                {
                    using (CryptoStream cryptoStreamDecrypt = new CryptoStream((Stream)memoryStream, decryptAes, CryptoStreamMode.Read))
                    {
                        using (StreamReader streamReaderDecrypt = new StreamReader((Stream)cryptoStreamDecrypt))
                        {
                            // The reader decodes the plaintext bytes as UTF-8, matching the
                            // writer's default in EncryptAes.
                            return streamReaderDecrypt.ReadToEnd();
                        }
                    }
                }
            }
        }
        /// <summary>
        /// Encryption Using DES Algorithm - External Key and IV Must Be of 8 Byte
        /// </summary>
        public static byte[] EncryptDes(string plainText, byte[] Key, byte[] IV)
        {
            if (plainText == null || plainText.Length <= 0)
            {
                throw new ArgumentNullException("plainText");
            }

            if (Key == null || Key.Length == 0)
            {
                throw new ArgumentNullException("Key");
            }
            if (IV == null || IV.Length == 0)
            {
                throw new ArgumentNullException("Key");
            }

            // DES takes an 8-byte key and an 8-byte IV; with this class's keys, the output grows
            // to the next multiple of 8 bytes.
            using (DES des = new DESCryptoServiceProvider())
            {
                des.Key = Key;
                des.IV = IV;

                var encryptor = des.CreateEncryptor(des.Key, des.IV);

                using (var memoryStream = new MemoryStream())
                {
                    using (var cs = new CryptoStream(memoryStream, encryptor, CryptoStreamMode.Write))
                    {
                        using (var streamWriter = new StreamWriter(cs))
                        {
                            streamWriter.Write(plainText);
                        }

                        // Taken after the writer's block closes, so the final padded block is
                        // included.
                        return memoryStream.ToArray();
                    }
                }
            }

        }

        /// <summary>
        /// Decryption Using DES Algorithm - External Key and IV Must Be of 8 Byte
        /// </summary>
        public static string DecryptDes(byte[] cipherText, byte[] Key, byte[] IV)
        {
            // Reverses EncryptDes with the same 8-byte key and IV.
            if (cipherText == null || cipherText.Length == 0)
            {
                throw new ArgumentNullException("cipherText");
            }
            if (Key == null || Key.Length == 0)
            {
                throw new ArgumentNullException("Key");
            }
            if (IV == null || IV.Length == 0)
            {
                throw new ArgumentNullException("Key");
            }

            using (DES des = new DESCryptoServiceProvider())
            {
                des.Key = Key;
                des.IV = IV;
                ICryptoTransform decryptDes = des.CreateDecryptor(des.Key, des.IV);

                using (MemoryStream memoryStream = new MemoryStream(cipherText))
                {
                    using (var cs = new CryptoStream(memoryStream, decryptDes, CryptoStreamMode.Read))
                    {
                        using (StreamReader reader = new StreamReader(cs))
                        {
                            return reader.ReadToEnd();
                        }
                    }
                }
            }
        }




        /// <summary>
        /// Uses RC2 with the 16-byte key and an 8-byte IV matching its block size. The steps are
        /// the same as in EncryptDes: write the UTF-8 text through a crypto stream, close it, then
        /// copy out the bytes.
        /// </summary>
        public static byte[] EncryptRc2(string plainText, byte[] Key, byte[] IV)
        {
            if (plainText == null || plainText.Length <= 0)
            {
                throw new ArgumentNullException("plainText");
            }

            if (Key == null || Key.Length == 0)
            {
                throw new ArgumentNullException("Key");
            }
            if (IV == null || IV.Length == 0)
            {
                throw new ArgumentNullException("Key");
            }

            using (RC2CryptoServiceProvider rc2 = new RC2CryptoServiceProvider())
            {
                rc2.Key = Key;
                rc2.IV = IV;

                var encryptor = rc2.CreateEncryptor(rc2.Key, rc2.IV);

                using (var memoryStream = new MemoryStream())
                {
                    using (var cs = new CryptoStream(memoryStream, encryptor, CryptoStreamMode.Write))
                    {
                        using (var streamWriter = new StreamWriter(cs))
                        {
                            streamWriter.Write(plainText);
                        }

                        // Read after the writer has closed the crypto stream, so the padding block
                        // is present.
                        return memoryStream.ToArray();
                    }

                }
            }
        }


        /// <summary>
        /// Reverses EncryptRc2; the key and IV must be the same arrays used to encrypt.
        /// </summary>
        public static string DecryptRc2(byte[] cipherText, byte[] Key, byte[] IV)
        {
            if (cipherText == null || cipherText.Length == 0)
            {
                throw new ArgumentNullException("cipherText");
            }
            if (Key == null || Key.Length == 0)
            {
                throw new ArgumentNullException("Key");
            }
            if (IV == null || IV.Length == 0)
            {
                throw new ArgumentNullException("Key");
            }

            using (RC2CryptoServiceProvider rc2 = new RC2CryptoServiceProvider())
            {

                rc2.Key = Key;
                rc2.IV = IV;
                ICryptoTransform decryptRc2 = rc2.CreateDecryptor(rc2.Key, rc2.IV);

                using (MemoryStream memoryStream = new MemoryStream(cipherText))
                {
                    using (var cs = new CryptoStream(memoryStream, decryptRc2, CryptoStreamMode.Read))
                    {
                        using (StreamReader reader = new StreamReader(cs))
                        {
                            // Returns the UTF-8 text that DecryptString then Base64-decodes for
                            // the DES step.
                            return reader.ReadToEnd();
                        }
                    }
                }

            }
        }
    }
}
