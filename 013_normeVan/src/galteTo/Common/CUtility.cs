/*
 * Gathers static helpers for the client: string-to-number and string-to-bool parsing that falls
 * back to zero or false instead of throwing, clamping a value into a range, fixed-point
 * formatting, cutting text at a NUL, a weighted mod-10 check digit, file and folder operations
 * that report failure as false, and adding or removing a value under the current user's Run
 * registry key. The CheckInputValue overloads chain these: parse the text, clamp it with
 * CheckValueRange, and in the digit overloads format the clamped value with strToStringDigit. The
 * parsing, file, path and registry helpers catch exceptions and return a default, so callers get
 * no error detail.
 */
using Microsoft.Win32;
using System;
using System.IO;
using System.Linq;

namespace galteTo.Common
{
    /// <summary>
    /// galteTolient_cs_2017で使用する便利機能を提供するクラス
    /// </summary>
    public class CUtility
    {
        /// <summary>
        /// 値のString文字列化を行う
        /// </summary>
        /// <param name="fValue">対象float値</param>
        /// <param name="nDigit">桁数</param>
        /// <returns></returns>
        public static string strToStringDigit(float fValue, Int32 nDigit)
        {
            // "F" plus nDigit is a fixed-point format that rounds to nDigit decimals using the
            // current culture's separator, e.g. 3.14159f with 2 gives "3.14".
            return fValue.ToString("F" + nDigit.ToString());
        }
        /// <summary>
        /// 値のString文字列化を行う
        /// </summary>
        /// <param name="dValue">対象double値</param>
        /// <param name="nDigit">桁数</param>
        /// <returns></returns>
        public static string strToStringDigit(double dValue, Int32 nDigit)
        {
            // Same fixed-point formatting as the float overload, e.g. 1.0 with 3 gives "1.000".
            return dValue.ToString("F" + nDigit.ToString());
        }

        /// <summary>
        /// String値→boolean値
        /// </summary>
        /// <param name="strValue">元値</param>
        /// <returns></returns>
        public static bool fStringToBoolean(string strValue)
        {
            bool value = false;

            // bool.TryParse accepts only "True" or "False" in any letter case, with surrounding
            // whitespace allowed, so "1", "yes", empty or null all end as false.
            try
            {
                //変換
                if (!bool.TryParse(strValue, out value))
                {
                    //できなかったら
                    value = false;
                }
            }
            catch (Exception )
            {
                //例外
                value = false;
            }


            return value;
        }
        /// <summary>
        /// String値→float値
        /// </summary>
        /// <param name="strValue">元値</param>
        /// <returns></returns>
        public static float fStringToFloat(string strValue)
        {
            float value = 0.0f;

            // TryParse uses the current culture and leaves 0 on failure, so unparseable, empty or
            // null text gives 0.0f and a real zero can't be told apart from bad input.
            try
            {
                //変換
                if (!float.TryParse(strValue, out value))
                {
                    //できなかったら
                    value = 0.0f;
                }
            }
            catch (Exception )
            {
                //例外
                value = 0.0f;
            }


            return value;
        }
        /// <summary>
        /// String値→double値
        /// </summary>
        /// <param name="strValue">元値</param>
        /// <returns></returns>
        public static double dStringToDouble(string strValue)
        {
            double value = 0.0;

            try
            {
                //変換
                if (!double.TryParse(strValue, out value))
                {
                    //できなかったら
                    value = 0.0;
                }
            }
            catch (Exception )
            {
                //例外
                value = 0.0;
            }

            return value;
        }
        /// <summary>
        /// String値→Int値
        /// </summary>
        /// <param name="strValue">元値</param>
        /// <returns></returns>
        public static int fStringToInt(string strValue)
        {
            Int32 value = 0;

            // Text outside the Int32 range, such as "3000000000", fails to parse and gives 0.
            try
            {
                //変換
                if (!Int32.TryParse(strValue, out value))
                {
                    //できなかったら
                    value = 0;
                }
            }
            catch (Exception)
            {
                //例外
                value = 0;
            }

            return value;
        }
        /// <summary>
        /// String値→Int16値
        /// </summary>
        /// <param name="strValue">元値</param>
        /// <returns></returns>
        public static Int16 fStringToInt16(string strValue)
        {
            Int16 value = 0;
            // Int16 holds -32768 to 32767, so "40000" gives 0 rather than a clamped value.
            try
            {
                //変換
                if (!Int16.TryParse(strValue, out value))
                {
                    //できなかったら
                    value = 0;
                }
            }
            catch (Exception)
            {
                //例外
                value = 0;
            }

            return value;

        } 

        /// <summary>
        /// IComparableを利用して、判定値が指定の範囲内にあるかチェックする
        /// </summary>
        /// <typeparam name="T">比較対象の型を指定（IComparableを継承している型）</typeparam>
        /// <param name="tValue">判定対象</param>
        /// <param name="tMin">範囲：MIN</param>
        /// <param name="tMax">範囲：MAX</param>
        /// <returns></returns>
        public static T CheckValueRange<T>(T tValue, T tMin, T tMax) where T : IComparable
        {
            T ret;
            // tMin is tested first, so when tMin exceeds tMax a value below tMin still returns
            // tMin. Example: value 15, min 0, max 10 makes the first test false and the second
            // true, returning 10. For double, NaN compares below every number, so a NaN value
            // comes back as tMin.
            if (tMin.CompareTo(tValue) > 0)
            {
                ret = tMin;
            }
            else if (tMax.CompareTo(tValue) < 0)
            {
                ret = tMax;
            }
            else
            {
                ret = tValue;
            }
            return ret;
        }
        /// <summary>
        /// Int値の範囲チェックを行う
        /// </summary>
        /// <param name="strValue">比較値</param>
        /// <param name="inMin">MIN値</param>
        /// <param name="inMax">MAX値</param>
        /// <returns></returns>
        public static Int32 CheckInputValue(string strValue, Int32 inMin, Int32 inMax)
        {
            // Unparseable text becomes 0 before clamping, so "abc" with range 1 to 10 returns 1,
            // not an error.
            return CheckValueRange<Int32>(CUtility.fStringToInt(strValue), inMin, inMax);
        }
        /// <summary>
        /// Double値の範囲チェックを行う
        /// </summary>
        /// <param name="strValue">比較値</param>
        /// <param name="dMin">MIN値</param>
        /// <param name="dMax">MAX値</param>
        /// <returns></returns>
        public static double CheckInputValue(string strValue, double dMin, double dMax)
        {
            return CheckValueRange<double>(CUtility.dStringToDouble(strValue), dMin, dMax);
        }


        /// <summary>
        /// Double値の範囲チェックを行う
        /// </summary>
        /// <param name="strValue">比較値</param>
        /// <param name="dMin">MIN値</param>
        /// <param name="dMax">MAX値</param>
        /// <returns></returns>
        public static string CheckInputValue(string strValue, double dMin, double dMax,Int32 nDigit)
        {
            // Example: "12.345" with range 0 to 10 and 1 digit parses to 12.345, clamps to 10 and
            // formats as "10.0".
            return CUtility.strToStringDigit(CheckValueRange<double>(CUtility.dStringToDouble(strValue), dMin, dMax),nDigit);
        }

        /// <summary>
        /// Float値の範囲チェックを行う
        /// </summary>
        /// <param name="strValue">比較値</param>
        /// <param name="fMin">MIN値</param>
        /// <param name="fMax">MAX値</param>
        /// <returns></returns>
        public static string CheckInputValue(string strValue, float fMin, float fMax, Int32 nDigit)
        {
            // Parsing to float first keeps only about seven significant digits before the value is
            // clamped and formatted.
            return CUtility.strToStringDigit(CheckValueRange<float>(CUtility.fStringToFloat(strValue), fMin, fMax), nDigit);
        }

        /// <summary>
        /// 文字列末尾の不要文字を切り捨てる処理
        /// </summary>
        /// <param name="strValue"></param>
        /// <returns></returns>
        public static string TrimEnd(string strValue)
        {
            Int32 inEntPos = -1;
            String strTrm = strValue; 
            try
            {
                // A null strValue throws here; the catch leaves inEntPos at -1, so null is
                // returned unchanged.
                inEntPos = strValue.IndexOf((char)0);
            }
            catch (Exception)
            {
            }

            if (inEntPos >= 0)
            {
                // Keeps the text before the first NUL, e.g. "AB\0CD" gives "AB"; with no NUL the
                // original string is returned.
                strTrm = strValue.Substring(0,inEntPos);
            }
            return strTrm;
        }

        /// <summary>
        /// チェックデジットの作成
        /// </summary>
        /// <param name="strCode"></param>
        /// <returns></returns>
        public static string fnCreateCheckDigit(string strCode)
        {
            Int32 inOddSum = 0;
            Int32 inEvenSum = 0;
            Int32 inMod = 0;
            Int32 inSrh = 0;
            string strWork;

            // Walks from the rightmost character in steps of two: positions 1, 3, 5 and so on from
            // the right go to inOddSum, positions 2, 4, 6 to inEvenSum, and any non-digit
            // character parses as 0.
            for (Int32 inIdx = 0; inIdx < strCode.Length; inIdx += 2)
            {
                inSrh = strCode.Length - inIdx - 1;
                if ((inSrh) >= 0)
                {
                    strWork = strCode.Substring(inSrh, 1);
                    inOddSum += CUtility.fStringToInt(strWork);
                }
                inSrh = strCode.Length - inIdx - 2;
                if ((inSrh) >= 0)
                {
                    strWork = strCode.Substring(inSrh, 1);
                    inEvenSum += CUtility.fStringToInt(strWork);
                }
            }
            // Odd positions weigh 3 and even ones 1; the result is what lifts the weighted sum to
            // the next multiple of 10. Example "123": odd 3+1=4, even 2, sum 14, (10-4)%10 gives
            // "6". Empty input gives "0"; null throws, as nothing here catches.
            inMod = inOddSum * 3 + inEvenSum;
            return ((10 - (inMod % 10)) % 10).ToString();
        }
        /// <summary>
        /// String値として取得する
        /// </summary>
        /// <param name="oValue">値</param>
        /// <returns></returns>
        public static string fnGetString(object oValue)
        {
            String strValue="";
            try
            {
                // A null value yields an empty string, and a throwing ToString also leaves it
                // empty.
                if (oValue != null)
                {
                    strValue = oValue.ToString();
                }
            }
            catch (Exception )
            {
            }
            return strValue;
        }

        /// <summary>
        /// Int値として取得する
        /// </summary>
        /// <param name="oValue">値</param>
        /// <returns></returns>
        public static Int32 fnGetInt(object oValue)
        {
            Int32 inValue = 0;
            try
            {
                // A null oValue makes ToString throw, which is caught to return 0; TryParse itself
                // sets inValue to 0 on failure, so "12.5" also gives 0.
                Int32.TryParse(oValue.ToString(), out inValue);
            }
            catch (Exception)
            {
            }
            return inValue;
        }
        /// <summary>
        /// Int16値として取得する
        /// </summary>
        /// <param name="oValue">値</param>
        /// <returns></returns>
        public static Int16 fnGetShort(object oValue)
        {
            Int16 inValue = 0;
            try
            {
                // Same handling as fnGetInt but for Int16, so "40000" gives 0.
                Int16.TryParse(oValue.ToString(), out inValue);
            }
            catch (Exception)
            {
            }
            return inValue;
        }

        /// <summary>
        /// ファイルの移動
        /// </summary>
        /// <param name="stFromPath"></param>
        /// <param name="stToPath"></param>
        /// <returns></returns>
        public static Boolean fnMoveFile(string stFromPath,string stToPath)
        {
            try
            {
                // The copy is made before the source is touched, so a failed copy leaves the
                // source in place; if the copy succeeds but the delete fails, both files remain
                // and false is returned.
                File.Copy(stFromPath, stToPath, true);
                System.IO.FileInfo oInfo = new System.IO.FileInfo(stFromPath);
                // Deleting a read-only file fails, so the attribute is cleared first; assigning
                // Normal also clears every other attribute of the source.
                if ((oInfo.Attributes & System.IO.FileAttributes.ReadOnly) == System.IO.FileAttributes.ReadOnly)
                {
                    oInfo.Attributes = System.IO.FileAttributes.Normal;
                }
                oInfo.Delete();
                return true;
            }
            catch (System.Exception )
            {
                return false;
            }
        }
        /// <summary>
        /// ファイルのコピー
        /// </summary>
        /// <param name="stFromPath"></param>
        /// <param name="stToPath"></param>
        /// <param name="bOverwrite">上書き可</param>
        /// <returns></returns>
        public static Boolean fnCopyFile(string stFromPath, string stToPath, Boolean bOverwrite)
        {
            try
            {
                // With bOverwrite false an existing destination makes Copy throw, which returns
                // false like any other failure.
                File.Copy(stFromPath, stToPath, bOverwrite);
                return true;
            }
            catch (System.Exception)
            {
                return false;
            }
        }


        /// <summary>
        /// ファイル名が適切かどうか
        /// </summary>
        /// <param name="fileName"></param>
        /// <returns></returns>
        public static Boolean IsValidFileName(string fileName)
        {
            try
            {
                if ((string.IsNullOrEmpty(fileName)))
                {
                    return false;
                }
                // Only null, empty and characters from GetInvalidFileNameChars are rejected; the file
                // or folder need not exist.
                return (Path.GetInvalidFileNameChars().Any(ch => fileName.Contains(ch)) == false);
            }
            catch (Exception )
            {
                return false;
            }
        }

        /// <summary>
        /// パスが適切かどうか
        /// </summary>
        /// <param name="path"></param>
        /// <returns></returns>
        public static Boolean IsValidPath(string path)
        {
            try
            {
                if ((string.IsNullOrEmpty(path)))
                {
                    return false;
                }
                // Only null, empty and characters from GetInvalidPathChars are rejected; whether
                // the path exists isn't checked.
                return (Path.GetInvalidPathChars().Any(ch => path.Contains(ch)) == false);
            }
            catch (Exception )
            {
                return false;
            }
        }

        /// <summary>
        /// 文字列を"で囲む
        /// </summary>
        /// <param name="stOrtStr"></param>
        /// <returns></returns>
        public static string AddDQStr(string stOrtStr)
        {
            // Embedded quotes aren't doubled, unlike CsvList.Add; a null argument concatenates as
            // empty, giving just two quotes.
            return "\"" + stOrtStr + "\"";
        }
        /// <summary>
        /// フォーマット文字列に置換する
        /// </summary>
        /// <param name="stFormatMess"></param>
        /// <param name="args"></param>
        /// <returns></returns>
        public static string ChgFormatMess(string stFormatMess, params Object[] args)
        {
            String stRetMess = stFormatMess;

            for (int nIdx = 0; nIdx < args.Length; nIdx++)
            {
                // Each {n} is replaced literally with args[n].ToString() in index order rather
                // than through string.Format, so "{0}-{1}" with "a" and 5 gives "a-5", specifiers
                // such as {0:D2} stay untouched, and a later placeholder inside text inserted for
                // an earlier index is replaced too. A null argument throws, as nothing catches.
                stRetMess = stRetMess.Replace("{" + nIdx.ToString() + "}", args[nIdx].ToString());

            }
            return stRetMess;

        }


        /// <summary>
        /// フォルダを作成
        /// </summary>
        /// <param name="srPath"></param>
        /// <returns></returns>
        public static Boolean gfMakeFolder(String srPath)
        {
            // Returns true whether the folder already existed or was just created; false only when
            // CreateDirectory throws.
            if (System.IO.Directory.Exists(srPath) == false)
            {
                try
                {
                    System.IO.Directory.CreateDirectory(srPath);
                }
                catch (System.Exception)
                {
                    return false;
                }
                return true;
            }
            else
            {
                return true;
            }
        }
        /// <summary>
        /// 現在バーション RUNへ登録する
        /// </summary>
        /// <param name="stName">登録名</param>
        /// <param name="stPath">登録値</param>
        public static void SetCurrentVersionRun(String stName, String stPath)
        {
            try
            {
                // Windows starts the programs listed under this HKCU Run key at the user's logon;
                // if the key is missing OpenSubKey returns null and SetValue throws, which the
                // empty catch swallows.
                RegistryKey runKey = Registry.CurrentUser.OpenSubKey("Software\\Microsoft\\Windows\\CurrentVersion\\Run", true);
                runKey.SetValue(stName, stPath);
                runKey.Close();
            }
            catch (Exception )
            {
            }
        }
        /// <summary>
        /// 現在バーション RUNから削除する
        /// </summary>
        /// <param name="stName">登録名</param>
        public static void DeleteCurrentVersionRun(String stName)
        {
            try
            {
                RegistryKey runKey = Registry.CurrentUser.OpenSubKey("Software\\Microsoft\\Windows\\CurrentVersion\\Run", true);
                // Passing false means a value that doesn't exist raises no exception; any other
                // failure is swallowed.
                runKey.DeleteValue(stName, false);
                runKey.Close();
            }
            catch (Exception )
            {
            }
        }


    }
}
