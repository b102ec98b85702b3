/*
 * Gathers static helpers for a WinForms client: P/Invoke declarations for user32, kernel32 and a
 * native library under lib, plus loaders for managed or native modules, password hashing, local
 * and database logging, path helpers and process launching. Module loaders report failures through
 * WriteError, which inserts a row into p_errlogtab through SqlHelper and then appends the text to
 * the daily local file through WriteLog; when the insert fails, only the exception text reaches
 * the file. Operation logging pairs a start insert with a later end-time update keyed by the same
 * Systmp. All paths are built from AbsolutelyPath, the startup directory.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Windows.Forms;
using System.IO;
using System.Diagnostics;
using System.Security.Cryptography;
using System.Data.SqlClient;
using System.Data;
using System.Drawing.Printing;
using System.Reflection;
using System.Runtime.InteropServices;
using CommonLib.utils;
namespace CommonLib
{
    public abstract class PubUtil
    {
        public const int WM_USER = 0x0400;
        public const int WM_COPYDATA = 0x004A; //包含共享数据的程序发送一个消息将数据放入一个WM_COPYDATA消息中，并发送到特定的另1个程序中。
        public const int WM_CLOSE = 0x0010; 
        /// <summary>
        /// Places a window under a new parent, as Win32 SetParent does; the result is the previous
        /// parent, or zero on failure.
        /// </summary>
        [DllImport("user32.dll", EntryPoint = "SetParent")]
        public static extern IntPtr SetParent(IntPtr hChild, IntPtr hParent);
        [DllImport("user32.dll", CharSet = CharSet.Auto)]
        public static extern int SetWindowPos(IntPtr hWnd, int hWndInsertAfter, int x, int y, int Width, int Height, int flags);
        /// <summary>
        /// Calls the native library's Delphi_Call with seven arguments; LoadDelphiDll is the
        /// wrapper that builds the StringBuilder values and handles failures.
        /// </summary>
        [DllImport("lib/DelphiDll.dll", EntryPoint = "Delphi_Call")]
        public extern static int Delphi_Call(StringBuilder Path, StringBuilder Path1, StringBuilder FrmCaption, StringBuilder SysParameterStr1, StringBuilder SysParameterStr2, int FrmShowid, StringBuilder SysParameterStr3);


        [DllImport("lib/DelphiDll.dll", EntryPoint = "Delphi_Init")]
        public extern static int Delphi_Init(StringBuilder ConStr);

        [DllImport("lib/DelphiDll.dll", EntryPoint = "Delphi_SetParams")]
        public extern static int Delphi_SetParams(int OperatorID, int systemID, StringBuilder OperatorName, StringBuilder WSName, StringBuilder SkinPathStr);

        [DllImport("lib/DelphiDll.dll", EntryPoint = "SetMainHandle")]
        public extern static int SetMainHandle(int MainHandle);

        /// <summary>
        /// No EntryPoint is given, so the export name is taken from the method name, and strings
        /// are passed as ANSI.
        /// </summary>
        [DllImport("lib/DelphiDll.dll", CharSet = CharSet.Ansi, CallingConvention = CallingConvention.StdCall)]
        public extern static int DelphiCallCSharpDll(StringBuilder DLLName, StringBuilder parms);

        /// <summary>
        /// Both StringBuilders and both lengths are passed by reference, so the native side can
        /// hand back text and its lengths.
        /// </summary>
        [DllImport("lib/DelphiDll.dll", CharSet = CharSet.Ansi, CallingConvention = CallingConvention.StdCall)]
        public extern static bool GetValidateCode(ref StringBuilder ValidateCodeE, ref int CodeELen, ref StringBuilder ValidateCodeT, ref int CodeTLen);
        [DllImport("lib/DelphiDll.dll", EntryPoint = "FreeDll")]
        public extern static int FreeDll(StringBuilder libKey);

        // Returns a pointer to the text, read with Marshal.PtrToStringAnsi: a StringBuilder can't be marshalled as a return value.
        [DllImport("lib/DelphiDll.dll", CharSet = CharSet.Ansi, CallingConvention = CallingConvention.StdCall)]
        public extern static IntPtr DownloadAttach(StringBuilder dfile, int hwnd);

        [DllImport("User32.dll ")]
        private extern static IntPtr FindWindow(string lpClassName, string lpWindowName);

        /// <summary>
        /// Starts a command line with a show-window value; TParamsData uses it to launch LSTest.exe
        /// with its parameter string.
        /// </summary>
        [DllImport("kernel32.dll")]
        public static extern int WinExec(string exeName, int operType);

        [DllImport("user32.dll")]
        public static extern IntPtr SendMessage(IntPtr hWnd, int msg, IntPtr wParam, IntPtr lParam);

        /// <summary>
        /// ClearMemory passes -1 for both sizes, which Windows treats as a request to trim the
        /// process working set.
        /// </summary>
        [DllImport("kernel32.dll", EntryPoint = "SetProcessWorkingSetSize")]
        public static extern int SetProcessWorkingSetSize(IntPtr process, int minSize, int maxSize);

        /// <summary>
        /// 加载C#DLL
        /// </summary>
        /// <param name="DllFileName"></param>
        /// <returns></returns>
        public static void LoadDll(string DllFileName, string[] args)
        {
            Cursor.Current = Cursors.WaitCursor;
            try
            {
                Assembly assBase = Assembly.LoadFrom(AbsolutelyPath + "lib/" + DllFileName);
                Type[] ss = assBase.GetTypes();
                foreach (Type s in ss)
                {
                    if (!s.ToString().EndsWith(".DllBaseClass")) continue;
                    // Wrapping args in an object array makes the whole string[] a single
                    // constructor argument; passing args directly would spread its strings as
                    // separate arguments.
                    object[] x = new object[] { args };
                    var y = (Activator.CreateInstance(s, x));
                }
            }
            catch (Exception ex)
            {
                WriteError("调用C#库出错！", ex.Message);
                MessageBox.Show("调用C#库出错！" + ex.Message);
            }
            finally
            {
                Cursor.Current = Cursors.Default;
            }
        }
        /// <summary>
        /// 加载C#DLL
        /// </summary>
        /// <param name="DllFileName"></param>
        /// <returns></returns>
        public static IForm LoadDllForm(string DllFileName, string[] args)
        {
            IForm iForm = null;
            Cursor.Current = Cursors.WaitCursor;
            try
            {
                Assembly assBase = Assembly.LoadFrom(AbsolutelyPath + "lib/" + DllFileName);
                Type[] ss = assBase.GetTypes();
                foreach (Type s in ss)
                {
                    if (!s.ToString().EndsWith(".DllBaseClass")) continue;
                    object[] x = new object[] { args };
                    iForm = (Activator.CreateInstance(s, x) as IForm);
                }
            }
            catch (Exception ex)
            {
                WriteError("调用C#库出错1！", ex.Message);
                MessageBox.Show("调用C#库出错1！" + ex.Message);
            }
            finally
            {
                Cursor.Current = Cursors.Default;
            }
            return iForm;
        }
        /// <summary>
        /// 加载C#DLL
        /// </summary>
        /// <param name="DllFileName"></param>
        /// <returns></returns>
        public static IForm LoadDllForm2(string DllFileName, string[] args)
        {
            IForm iForm = null;
            Cursor.Current = Cursors.WaitCursor;
            try
            {
                // Unlike LoadDllForm, the file name is resolved against the startup directory with
                // no lib/ prefix, so callers pass any subfolder themselves.
                Assembly assBase = Assembly.LoadFrom(AbsolutelyPath + DllFileName);
                Type[] ss = assBase.GetTypes();
                foreach (Type s in ss)
                {
                    if (!s.ToString().EndsWith(".DllBaseClass")) continue;
                    object[] x = new object[] { args };
                    iForm = (Activator.CreateInstance(s, x) as IForm);
                }
            }
            catch (Exception ex)
            {
                WriteError("调用C#库出错2！", ex.Message);
                MessageBox.Show("调用C#库出错2！" + ex.Message);
            }
            finally 
            { 
                Cursor.Current = Cursors.Default; 
            }
            return iForm; 
        }
        /// <summary>
        /// An empty flag routes to the native loader; any other value, including null, loads a
        /// managed library with no arguments.
        /// </summary>
        public static void LoadDllEx(string DllFileName, string NewModelFlag)
        {
            if (NewModelFlag == "")
            {
                LoadDelphiDll(DllFileName);
            }
            else
            {
                LoadDll(DllFileName, new string[] { });
            }
        }
        public static int LoadDelphiDll(string DllFileName)
        {
            // The first path gets the lib/ prefix and the second is the bare file name, so "a.dll"
            // gives "lib/a.dll" and "a.dll"; the other arguments are empty strings and 0.
            return LoadDelphiDll("lib/" + DllFileName, DllFileName, "", "", "", 0, "");

        }
        public static int LoadDelphiDll(string sPath,string sPath1)
        {
            return LoadDelphiDll(sPath, sPath1, "", "", "", 0, "");

        }
        public static int LoadDelphiDll(string sPath,string sPath1, string sFrmCaption)
        {
            return LoadDelphiDll(sPath, sPath1, sFrmCaption, "", "", 0, "");

        }
        /// <summary>
        /// Copies each string into a StringBuilder to match the import and returns Delphi_Call's
        /// result. If the call throws, for example when the library cannot be loaded, the error is
        /// logged and shown and 0 is returned.
        /// </summary>
        public static int LoadDelphiDll(string sPath,string sPath1, string sFrmCaption, string sSysParameterStr1, string sSysParameterStr2, int FrmShowid, string sSysParameterStr3)
        {
            int iResult = 0;
            Cursor.Current = Cursors.WaitCursor;
            try
            {
                StringBuilder Path = new StringBuilder();
                Path.Append(sPath);
                StringBuilder Path1 = new StringBuilder();
                Path1.Append(sPath1);
                StringBuilder FrmCaption = new StringBuilder();
                FrmCaption.Append(sFrmCaption);
                StringBuilder SysParameterStr1 = new StringBuilder();
                SysParameterStr1.Append(sSysParameterStr1);//relogin
                StringBuilder SysParameterStr2 = new StringBuilder();
                SysParameterStr2.Append(sSysParameterStr2);//PWFlag
                StringBuilder SysParameterStr3 = new StringBuilder();
                SysParameterStr3.Append(sSysParameterStr3);//Ver
                iResult = Delphi_Call(Path, Path1, FrmCaption, SysParameterStr1, SysParameterStr2, FrmShowid, SysParameterStr3);
            }
            catch (System.Exception ex)
            {
                WriteError("调用delphi库出错！", ex.Message);
                MessageBox.Show("调用delphi库出错！");
            }
            finally
            {
                Cursor.Current = Cursors.Default;
            }
            return iResult;
        }
        /// <summary>
        /// 密码加密
        /// </summary>
        /// <param name="strPassword"></param>
        /// <returns></returns>
        public static string EncryptPassword(string strPassword)
        {
            //先固定加密,在加密
            strPassword = "2006" + strPassword + "New System";

            // 创建加密实例对象
            byte[] value = Encoding.ASCII.GetBytes(strPassword);
            SHA1 sha1 = new SHA1CryptoServiceProvider();

            // 从Bye数组中获得加密后的Hash值
            byte[] Hash = sha1.ComputeHash(value);

            // 编码加密后的Hash值
            string password = BitConverter.ToString(Hash).Replace("-", "");

            return password;
        }

        /// <summary>
        /// 释放Form资源
        /// </summary>
        /// <param name="FrmSource">form源</param>
        /// <returns></returns>
        public static void ReleaseForm(Form FrmSource)
        {
            if (FrmSource != null)
            {
                FrmSource.Close();
                FrmSource.Dispose();
            }
            FrmSource = null;
        }
        public static Dictionary<string, DllModule> ModuleForms = new Dictionary<string, DllModule>();
        /// <summary>
        /// 写Debug
        /// </summary>
        /// <param name="str">内容</param>
        /// <returns></returns>
        public static void WriteLog(string str)
        {
            try
            {
                // Writes one file per day, named by the date in yyyy-MM-dd form, under clientLogs.
                // If that folder does not exist, creating the file throws and the line is silently
                // lost.
                string strFile = AbsolutelyPath + "clientLogs/" + DateTime.Now.ToString("yyyy-MM-dd") + "记录.txt";
                StreamWriter sw;
                if (!File.Exists(strFile))
                    sw = File.CreateText(strFile);
                else
                    sw = File.AppendText(strFile);
                // Each line starts with the time down to milliseconds.
                sw.WriteLine(DateTime.Now.ToString("HH:mm:ss:fff：") + str);
                sw.Close();
            }
            catch (Exception ex)
            {

            }
        }
        /// <summary>
        /// The format is applied before the inner try, so placeholders that do not match args throw
        /// FormatException to the caller.
        /// </summary>
        public static void WriteLog(string sFormat, params object[] args)
        {
            WriteLog(string.Format(sFormat, args));
        }
        /// <summary>
        /// 将错误信息添加到ErrLogtable
        /// </summary>
        /// <param name="Content"></param>
        /// <param name="ErrMsg"></param>
        public static void WriteError(string Content, string ErrMsg)
        {
            try
            {
                string strsql = "insert into p_errlogtab(Operatedate,Operator,Content,ErrMsg,Ws) values(getdate(),@Operator,@Content,@ErrMsg,@Ws)";
                SqlParameter[] parameters = new SqlParameter[]{
					new SqlParameter("@Content", SqlDbType.VarChar, 500),
					new SqlParameter("@ErrMsg", SqlDbType.VarChar,8000),
					new SqlParameter("@Operator", (object)ERPInfo.Instance.EmployeeName ?? ""),
					new SqlParameter("@Ws", (object)ERPInfo.Instance.WSName ?? "")};
                parameters[0].Value = Content;
                parameters[1].Value = ErrMsg;
                SqlHelper.ExecuteNonQuery(CommandType.Text, strsql, parameters);
                WriteLog(Content + "  " + ErrMsg);
            }
            catch (Exception ex)
            {
                WriteLog(ex.Message);
            }
        }
        /// <summary>
        /// 默认to mtp
        /// </summary>
        /// <returns></returns>
        public static int DefaultMainTag()
        {
            int defaultMainTag = 1; /*0传统模式，1移动端模式*/
            try
            {
                string sql = "select defaultMainTag from p_SystemTab";
                DataTable dt = SqlHelper.ExecuteDataTable(sql);
                // Appending "" turns DBNull into an empty string, so a null column keeps the
                // default.
                string sdefaultMainTag = dt.Rows[0]["defaultMainTag"] + "";
                if (!string.IsNullOrEmpty(sdefaultMainTag))
                {
                    defaultMainTag = Convert.ToInt32(sdefaultMainTag);
                }
            }
            catch (Exception ex)
            { }
            return defaultMainTag;
        }

        /// <summary>
        /// 记入操作记录
        /// </summary>
        /// <param name="Systmp">业务编号，表示唯一操作</param>
        /// <param name="Code">单据号</param>
        /// <param name="OperatType">操作类型</param>
        /// <param name="OperatContent">操作内容</param>
        /// <param name="OperatObject">操作对象</param>
        public static void WriteOpLog(string Systmp,string Code,string OperatType,string OperatContent,string OperatObject)
        {
            try
            {
                string strsql = "insert into P_LogTab(Coid,systemtmp,Type,Content,Object,stdt,Operator,Ws) values(@Coid,@systemtmp,@Type,@Content,@Object,getdate(),@Operator,@Ws)";
                SqlParameter[] parameters = new SqlParameter[]{
                    new SqlParameter("@Coid", (object)Code ?? ""),
                    new SqlParameter("@systemtmp", (object)Systmp ?? ""),
                    new SqlParameter("@Type", (object)OperatType ?? ""),
                    new SqlParameter("@Content", (object)OperatContent ?? ""),
                    new SqlParameter("@Object", (object)OperatObject ?? ""),
                    new SqlParameter("@Operator", (object)ERPInfo.Instance.EmployeeName ?? ""),
                    new SqlParameter("@Ws", (object)GetMachineName() ?? "")};
                SqlHelper.ExecuteNonQuery(CommandType.Text, strsql, parameters);
            }
            catch (Exception ex) { 
                WriteError("日志记录出错错误",ex.Message);
            }
        }
        /// <summary>
        /// 记入操作记录结束时间
        /// </summary>
        /// <param name="Systmp">业务编号，表示唯一操作</param>
        public static void WriteOpLog(string Systmp)
        {
            try
            {
                // Every row with this Systmp is updated, so reusing a value overwrites the end
                // time of earlier records too; with no matching row, nothing changes.
                string strsql = "update P_LogTab set eddt=getdate() where systemtmp=@systemtmp";
                SqlParameter[] parameters = new SqlParameter[]{
                    new SqlParameter("@systemtmp", (object)Systmp ?? "")};
                SqlHelper.ExecuteNonQuery(CommandType.Text, strsql, parameters);
            }
            catch (Exception ex)
            {
                WriteError("日志记录出错错误", ex.Message);
            }
        }

        /// <summary>
        /// 获取机器名
        /// </summary>
        /// <returns></returns>
        public static string GetMachineName()
        {
            // Dns.GetHostName can throw here, whereas getHostName below catches the error and
            // returns an empty string.
            return System.Net.Dns.GetHostName();
        }

        /// <summary>
        /// 取绝对文件名
        /// </summary>
        public static string AbsolutelyFileName
        {
            get { return Application.ExecutablePath; }
        }
        /// <summary>
        /// 取绝对路径名
        /// </summary>
        public static string AbsolutelyPath
        {
            // Returns the startup directory plus "/"; the lib/, clientLogs/ and LSTest.exe paths
            // in this class and in TParamsData are appended to it.
            get { return Application.StartupPath + "/"; }
        }
        public static string LSTestFileName
        {
            get
            {
                return AbsolutelyPath + "LSTest.exe";
            }
        }
        /// <summary>
        /// 将本地计算机IP地址转换为主机名字
        /// </summary>
        /// <returns>主机名字</returns>
        public static String getHostName()
        {
            string returnValue = string.Empty;
            try
            {
                //返回本地计算机主机名
                returnValue = System.Net.Dns.GetHostName();
            }
            catch
            {
            }
            return returnValue;
        }

        /// <summary>
        /// Closes and disposes the form, then calls ClearMemory; a null form does nothing,
        /// including skipping ClearMemory.
        /// </summary>
        public static void UnLoadDLL(Form form)
        {
            if (null != form)
            {
                form.Close();
                form.Dispose();
                form = null;
                ClearMemory();
            }
        }
        /// <summary>
        /// Runs a full collection, waits for finalizers to finish, and then on NT-family Windows
        /// asks the OS to trim the working set.
        /// </summary>
        public static void ClearMemory()
        {
            GC.Collect();
            GC.WaitForPendingFinalizers();
            if (Environment.OSVersion.Platform == PlatformID.Win32NT)
            {
                SetProcessWorkingSetSize(Process.GetCurrentProcess().Handle, -1, -1);
            }
        }

        /// <summary>
        /// 启动另一个应用程序
        /// </summary>
        /// <param name="filename">另一个应用程序的exe文件名</param>
        /// <param name="args">传递的参数</param>
        /// <returns>操作是否成功</returns>
        public static bool StartProcess(string filename, string[] args)
        {
            try
            {
                //生成调用参数，各参数之间以空格分隔
                string strArg = "";
                foreach (string s in args)
                {
                    strArg += s + " ";
                }
                strArg = strArg.Trim();

                //创建一个新的进程
                Process MyProcess = new Process();
                ProcessStartInfo MyProcessStartInfo = new ProcessStartInfo(filename, strArg);

                //启动它
                MyProcess.StartInfo = MyProcessStartInfo;
                MyProcess.StartInfo.UseShellExecute = false;
                MyProcess.Start();

                return true;
            }

            catch (Exception e)
            {
                MessageBox.Show("启动应用程序时出错！原因：" + e.Message);
            }
            return false;
        }
    }
}
