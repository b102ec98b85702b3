/*
 * Collects the user, display type, position, size, directory, file ids and file details, and
 * formats them into a pipe-separated key=value string. Each Call method starts LSTest.exe from the
 * startup directory with that string through WinExec and returns the string. The setters only
 * store values, so they must run before the matching Call method. The Call methods only read
 * fields, so one instance can be called more than once.
 */
using System;
using System.Collections.Generic;
namespace CommonLib
{
    public class TParamsData
    {
        /// <summary>
        /// Uses upByParentId as the display type.
        /// </summary>
        public TParamsData(IntPtr mainHandle)
            : this(fmUpdateDownloadType.upByParentId, mainHandle)
        {
        }

        public TParamsData(fmUpdateDownloadType fmType, IntPtr mainHandle)
        {
            // The handle is cast to int, which throws OverflowException if the value does not fit
            // in 32 bits.
            _mainHandle = (int)mainHandle;
            // The user id is copied once here, so a later change to ERPInfo.EmployeeId is not seen
            // by this object.
            _userId = ERPInfo.Instance.EmployeeId;
            _type = fmType;
            // -1 marks position, size and directory as not set; they are sent as -1 unless a
            // setter changes them.
            _left = -1;
            _top = -1;
            _width = -1;
            _height = -1;
            _directoryId = -1;
            _fileIds = new List<int>();
        }
        public void setLocation(int left, int top)
        {
            this._left = left;
            this._top = top;
        }
        public void setSize(int width, int height)
        {
            this._width = width;
            this._height = height;

        }
        public void setParent(int directoryId)
        {
            this._directoryId = directoryId;
        }

        public void setFilePath(string filepath)
        {
            this._filePath = filepath;
        }

        public void SetfileNumber(string fileNumber)
        {
            this._fileNumber = fileNumber;
        }

        public void SetspecieNo(string specieNo)
        {
            this._specieNo = specieNo;
        }
        /// <summary>
        /// Ids are appended in call order, and duplicates are kept.
        /// </summary>
        public void addFileId(int fileId)
        {
            this._fileIds.Add(fileId);
        }
        /// <summary>
        /// 构造参数数据结构
        /// </summary>
        /// <returns>返回数据结构的字符串内容    参数个数、用户编号、显示方式、起始坐标、控件宽度、控件高度、父目录编号、文件编号组合、父窗体的句柄 </returns>
        public string CallUpdateUI()
        {
            //传递参数结构：参数总数|用户编号|上传方式|X坐标|Y坐标|宽度|高度|父目录编号|文件编号串|窗体句柄
            string curPath = PubUtil.LSTestFileName;

            string fmt = "paramsCount=9|userId={0}|type={1}|left={2}|top={3}|width={4}|height={5}|directoryId={6}|fileIds={7}|mainHandle={8}|";

            string idList = "";
            for (int i = 0; i < _fileIds.Count; i++)
                idList += (_fileIds[i]).ToString() + ",";

            string parms = string.Format(fmt, _userId, (int)_type, _left, _top, _width, _height, _directoryId, idList, _mainHandle);

            // The startup path and the parameters are joined with one space. WinExec's result is
            // not checked, so the string is returned whether or not the program started.
            PubUtil.WinExec(curPath + " " + parms, 1 | 8); //先显示，后重画，调用本地文档管理
            return parms;
        }

        public string CallUpdateUIEx()
        {
            //传递参数结构：参数总数|用户编号|上传方式|X坐标|Y坐标|宽度|高度|父目录编号|文件编号串|窗体句柄|文件型号|文件制号
            string curPath = PubUtil.LSTestFileName;

            // Sends the same keys as CallUpdateUI plus fileNumber and specieNo; a field whose
            // setter was never called formats as an empty value.
            string fmt = "paramsCount=11|userId={0}|type={1}|left={2}|top={3}|width={4}|height={5}|directoryId={6}|fileIds={7}|mainHandle={8}|fileNumber={9}|specieNo={10}|";

            string idList = "";
            for (int i = 0; i < _fileIds.Count; i++)
                idList += (_fileIds[i]).ToString() + ",";

            string parms = string.Format(fmt,
                _userId, (int)_type, _left, _top, _width, _height, _directoryId,
                idList, _mainHandle, _fileNumber, _specieNo);

            PubUtil.WinExec(curPath + " " + parms, 1 | 8);//先显示，后重画，调用本地文档管理
            return parms;
        }
        //Vista系统这个调用不能去掉，因为没有了DLL型的ActiveX，故采用exe方式调用。
        public string CallUploadUIEx()
        {
            //传递参数结构：参数总数|用户编号|上传方式|X坐标|Y坐标|宽度|高度|父目录编号|文件编号串|窗体句柄|文件型号|文件制号|文件路径
            string curPath = PubUtil.LSTestFileName;

            // fileIds is always sent empty, filePath comes last with no closing pipe, and 12 is
            // passed as the show value.
            string fmt = "paramsCount=12|userId={0}|type={1}|left={2}|top={3}|width={4}|height={5}|directoryId={6}|fileIds={7}|mainHandle={8}|fileNumber={9}|specieNo={10}|filePath={11}";

            string parms = string.Format(fmt,
                _userId, (int)_type, _left, _top, _width, _height, _directoryId,
                string.Empty, _mainHandle, _fileNumber, _specieNo, _filePath);

            PubUtil.WinExec(curPath + " " + parms, 12);//调用本地文档管理
            return parms;
        }

        public string CallDownload(string downloadFileName)
        {
            string curPath = PubUtil.LSTestFileName;

            string fmt = "paramsCount=2|downloadPath={0}|mainHandle={1}|";

            string idList = "";
            for (int i = 0; i < _fileIds.Count; i++)
                idList += (_fileIds[i]).ToString() + ",";

            // Spaces in the path are replaced with '*' so the path stays a single token on the
            // command line; a null name throws NullReferenceException.
            string parms = string.Format(fmt, downloadFileName.Replace(' ', '*'), _mainHandle);

            PubUtil.WinExec(curPath + " " + parms, 2); //本地新产生调用窗体

            return parms;
        }

        public string CallSmartClient()
        {
            string curPath = PubUtil.LSTestFileName;

            // Only the user id and the handle are sent, with classType fixed to frmSmartClient.
            string fmt = "paramsCount=3|classType=frmSmartClient|userId={0}|mainHandle={1}";

            string idList = "";
            for (int i = 0; i < _fileIds.Count; i++)
                idList += (_fileIds[i]).ToString() + ",";

            string parms = string.Format(fmt, _userId, _mainHandle);

            PubUtil.WinExec(curPath + " " + parms, 1 | 8);
            return parms;
        }

        public string CallDeleteFile()
        {
            string curPath = PubUtil.LSTestFileName;

            // Sends the ids in the same comma-terminated form as CallUpdateUI.
            string fmt = "paramsCount=4|classType=deleteFile|userId={0}|mainHandle={1}|fileIds={2}";

            string idList = "";
            for (int i = 0; i < _fileIds.Count; i++)
                idList += (_fileIds[i]).ToString() + ",";

            string parms = string.Format(fmt, _userId, _mainHandle, idList);

            PubUtil.WinExec(curPath + " " + parms, 1 | 8);
            return parms;
        }

        private int _mainHandle;
        private int _userId;
        private fmUpdateDownloadType _type;
        private int _left;
        private int _top;
        private int _width;
        private int _height;
        private int _directoryId;
        private string _filePath;
        private string _fileNumber;
        private string _specieNo;
        private List<int> _fileIds;
    }
}
