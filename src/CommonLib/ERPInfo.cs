/*
 * Keeps the logged-in operator and session settings in one lazily created instance. PubUtil's
 * error and operation logs read the operator name and workstation from it, and TParamsData reads
 * the user id. SetDephiDllParams pushes part of these settings to the native library.
 */
using System.Text;
using System.Windows.Forms;
using CommonLib.utils;

namespace CommonLib
{
    public sealed class ERPInfo
    {
        private static ERPInfo _instance = null;
        private ERPInfo()
        { }

        public static ERPInfo Instance
        {
            get
            {
                // The first read of Instance creates the object, and every later read returns that
                // same object.
                if (_instance == null) _instance = new ERPInfo();
                return _instance;
            }
        }

        public int EmployeeId = 0; //操作员ID
        public string EmployeeName = ""; //操作员名
        public string GroupId = string.Empty;//操作员所属专业组ID
        public int SoftOpenMode = 0; //打开方式 0 打开所有功能 1 系统维护 ；2设置专业组
        public bool LoginResult = false; //操作员工号获取专业组ID返回结果
        public int SubSysId = 0; //子系统编号
        public string SubSysName = string.Empty; //子系统名称
        public string AccountBook;//账套
        public string Privilege = string.Empty; //ERP权限值-原有
        public int SubCount = 0; //子系统数量
        public string OperatorName = "";
        public string WSName = "";//工作站
        public string ClientName = "";
        public ENUMCloseAction ExitResult = ENUMCloseAction.caNone;
        public bool bSmartClientIsOK = true; //客户端预先下载并安装成功否
        public string UpdateIP = ""; //文件服务器IP
        public string SkinPath = ""; //皮肤路径
        /// <summary>
        /// Set EmployeeId, SubSysId, OperatorName, WSName and SkinPath before calling, because the
        /// fields are read only at call time; any later change needs another call.
        /// </summary>
        public void SetDephiDllParams()
        {
            StringBuilder OperatorNameStr = new StringBuilder();
            OperatorNameStr.Append(OperatorName);
            StringBuilder WSNameStr = new StringBuilder();
            WSNameStr.Append(WSName);
            StringBuilder SkinPathStr = new StringBuilder();
            SkinPathStr.Append(SkinPath);
            PubUtil.Delphi_SetParams(EmployeeId, SubSysId, OperatorNameStr, WSNameStr, SkinPathStr);
        }

    }
}
