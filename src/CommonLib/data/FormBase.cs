/*
 * Base DevExpress form that remembers the selected values of ComboBox controls for each operator,
 * module and form. On Load it sets the icon, takes ModuleFileName from the assembly file name and
 * calls UserSet, which reads saved values through SqlHelper, stores each one in the matching
 * ComboBox's Tag, and hooks SelectedValueChanged so that value changes made without focus return
 * to it. On FormClosed it writes each configured ComboBox's current SelectedValue to
 * p_systemusersetdetailtab, updating or inserting a row through a SqlCommandBuilder. Both database
 * paths run only when SqlHelper.conn is set, and they swallow every exception.
 */
using System;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Windows.Forms;
using DevExpress.XtraEditors;
using CommonLib;
using System.Data.SqlClient;
using DevExpress.LookAndFeel;
using DevExpress.Skins;

namespace CommonLib.data
{
    /// <summary>
    /// Derived forms need OperatorId and DLLCoid set before Load fires, because UserSet reads them
    /// then.
    /// </summary>
    public class FormBase : DevExpress.XtraEditors.XtraForm
    {
        /// <summary>
        /// Created in InitializeComponent with the same skin name as the form's own LookAndFeel.
        /// </summary>
        private DevExpress.LookAndFeel.DefaultLookAndFeel defaultLookAndFeel1;

        private string _FormText;

        /// <summary>
        /// 页面标题
        /// </summary>
        public string FormText
        {
            get { return _FormText; }
            set { _FormText = value; }
        }

        /// <summary>
        /// Replaced by "-1" in UserSet when null, so a form without an operator reads and saves its
        /// settings under that id.
        /// </summary>
        private string _OperatorId;

        /// <summary>
        /// 员工号
        /// </summary>
        public string OperatorId
        {
            get { return _OperatorId; }
            set { _OperatorId = value; }
        }

        private string _OperatorName;

        /// <summary>
        /// 员工姓名
        /// </summary>
        public string OperatorName
        {
            get { return _OperatorName; }
            set { _OperatorName = value; }
        }

        private string _Privilege;

        /// <summary>
        /// 操作权限
        /// </summary>
        public string Privilege
        {
            get { return _Privilege; }
            set { _Privilege = value; }
        }

        /// <summary>
        /// Compared with the modid column of p_systemusersetdetailtab, both when reading and when
        /// saving settings.
        /// </summary>
        private string _DLLCoid;

        /// <summary>
        /// 地区代码
        /// </summary>
        public string DLLCoid
        {
            get { return _DLLCoid; }
            set { _DLLCoid = value; }
        }

        private string _ModuleId;

        /// <summary>
        /// 模块ID
        /// </summary>
        public string ModuleId
        {
            get { return _ModuleId; }
            set { _ModuleId = value; }
        }

        /// <summary>
        /// Overwritten in FormBase_Load with the file name of the assembly that defines the runtime
        /// form type, so a value set before Load does not survive.
        /// </summary>
        private string _ModuleFileName;  
        /// <summary>
        /// 模块文件名
        /// </summary>
        public string ModuleFileName
        {
            get { return _ModuleFileName; }
            set { _ModuleFileName = value; }
        }


        private System.ComponentModel.IContainer components = null;

        public FormBase()
        {
            // Enables DevExpress form skinning before the designer code applies the form's
            // look-and-feel settings.
            DevExpress.Skins.SkinManager.EnableFormSkins();
            InitializeComponent();            
        }

        /// <summary>
        /// 记住表单当前的用户设置
        /// </summary>
        public void UserSet()
        {
            try
            {                
                // Without a shared connection the controls keep their own values and no handler is
                // hooked.
                if (SqlHelper.conn != null)
                {
                    // A SqlParameter whose Value is null counts as not supplied, so null strings
                    // become "" through + "" below and a null OperatorId becomes "-1".
                    if (this.OperatorId == null) this.OperatorId = "-1";

                    // Joins each saved value to its control definition and keeps only enabled
                    // definitions for this module file, form name, operator and DLLCoid; module
                    // and form names are compared without regard to case.
                    string strSql = @"select b.formName, b.controlName, b.controlType, a.defaultValue
  from p_systemusersetdetailtab a
  left join p_systemusersettab b on a.controlid = b.id
 where LOWER(b.modid) = lower(@ModuleFileName)
   and lower(b.formname) = lower(@FormName)
   and a.operatorid = @OperatorId
   and a.modid=@DLLCoid
   and isnull(b.enabled,0) = 1";
                    DataTable dt = SqlHelper.ExecuteDataSet(CommandType.Text, strSql, "temp",
                        new SqlParameter("@ModuleFileName", this.ModuleFileName + ""),
                        new SqlParameter("@FormName", this.Name + ""),
                        new SqlParameter("@OperatorId", this.OperatorId),
                        new SqlParameter("@DLLCoid", this.DLLCoid + "")).Tables[0];

                    if (dt.Rows.Count > 0)
                    {
                        foreach (DataRow dr in dt.Rows)
                        {
                            // Find searches all nested child controls for the stored name; only
                            // the first match is used.
                            Control[] ctls = this.Controls.Find(dr["controlName"].ToString(), true);
                            // The matched control must be a ComboBox: for any other type the
                            // as-cast gives null, the exception is swallowed by the catch, and
                            // later rows are not processed. The saved value goes into Tag, where
                            // the handler reads it when the list gets its values.
                            if (ctls != null && ctls.Length > 0)
                            {
                                (ctls[0] as ComboBox).Tag = dr["defaultValue"] + "";

                                (ctls[0] as ComboBox).SelectedValueChanged += new EventHandler(FormBase_SelectedIndexChanged);
                            }
                        }
                    }
                }
            }
            catch(Exception)
            {

            }
        }

        //combobox值改变记录
        void FormBase_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (!this.DesignMode)
            {
                try
                {
                    // Acts only on changes made while the ComboBox lacks focus, such as binding or
                    // reloading its DataSource; the user's own changes in the focused box are left
                    // alone.
                    if (!(sender as ComboBox).Focused)
                    {
                        // An empty Tag means nothing was saved, so the first row of the DataSource
                        // is chosen and remembered; otherwise the saved Tag value is selected
                        // again. The final assignment keeps Tag equal to the current selection.
                        if ((sender as ComboBox).Tag + "" == "")            
                        {
                            if ((sender as ComboBox).Items.Count > 0)
                            {
                                // Reads the first DataTable row through ValueMember; a DataSource
                                // of any other type gives null here, and the exception is
                                // swallowed.
                                string firstValue = ((sender as ComboBox).DataSource as DataTable).Rows[0][(sender as ComboBox).ValueMember] + "";
                                (sender as ComboBox).Tag = firstValue;
                                (sender as ComboBox).SelectedValue = firstValue;
                            }
                        }
                        else
                        {
                            (sender as ComboBox).SelectedValue = (sender as ComboBox).Tag + "";
                        }
                        (sender as ComboBox).Tag = (sender as ComboBox).SelectedValue;
                    }
                }
                catch (Exception)
                {
                }
            }
        }

        /// <summary>
        /// 加载页面，设置图标和界面控件默认值
        /// </summary>
        private void FormBase_Load(object sender, EventArgs e)
        {
            // Skipped in design mode, so the designer neither loads the icon file nor queries the
            // database.
            if (!this.DesignMode)
            {
                //加载指定图标
                this.Icon = new Icon(PubUtil.AbsolutelyPath + "Images/icon/a.ico");

                //获得当前菜单Dll文件名
                string strPath = this.GetType().Assembly.Location;
                // Keeps only the text after the last backslash, so C:\App\Sales.dll becomes
                // Sales.dll; with no backslash LastIndexOf gives -1 and the whole path is kept.
                strPath = strPath.Substring(strPath.LastIndexOf('\\') + 1);

                ModuleFileName = strPath;

                //设置界面控件默认值
                this.UserSet();
            }
        }

        /// <summary>
        /// 关闭窗口时修改操作设置数据表
        /// </summary>
        private void FormBase_FormClosed(object sender, FormClosedEventArgs e)
        {
            try
            {
                // Saving needs the shared connection and is skipped in design mode; the
                // surrounding catch keeps database errors from propagating out of the close
                // handler.
                if (SqlHelper.conn != null)
                {
                    if (!DesignMode)
                    {
                        //修改配置数据库表
                        string strSql = @"select id, controlName, controlType
  from p_systemusersettab
 where LOWER(modid) = LOWER(@ModuleFileName)
   and lower(formname) = LOWER(@FormName)
   and ISNULL(enabled, 0) = 1";
                        // Lists enabled control definitions for this module and form only, with no
                        // operator filter, so the first close creates rows for the current
                        // operator.
                        DataTable dt = SqlHelper.ExecuteDataSet(CommandType.Text, strSql, "temp",
                            new SqlParameter("@ModuleFileName", this.ModuleFileName + ""),
                            new SqlParameter("@FormName", this.Name + "")).Tables[0];

                        if (dt.Rows.Count > 0)
                        {
                            foreach (DataRow dr in dt.Rows)
                            {
                                Control[] ctls = this.Controls.Find(dr["controlName"].ToString(), true);
                                if (ctls != null && ctls.Length > 0)
                                {
                                    // Loads the saved row for this control, DLLCoid and operator;
                                    // select * brings back the table's key columns, which
                                    // SqlCommandBuilder needs to generate UPDATE and INSERT
                                    // commands.
                                    strSql = "select * from p_systemusersetdetailtab where controlid=" + dr["id"] + " and modid=@DLLCoid and operatorid=@OperatorId";
                                    SqlDataAdapter myAdapter = SqlHelper.ExecuteAdapter(CommandType.Text, strSql,
                                        new SqlParameter("@DLLCoid", this.DLLCoid + ""),
                                        new SqlParameter("@OperatorId", this.OperatorId));
                                    DataSet sita = new DataSet();
                                    myAdapter.Fill(sita);
                                    // Creating the builder attaches it to the adapter, so the
                                    // Update calls below use its generated commands although the
                                    // variable is not referenced again.
                                    SqlCommandBuilder myCtrlBuilder = new SqlCommandBuilder(myAdapter);
                                    DataTable dtSet = sita.Tables[0];
                                    if (dtSet.Rows.Count > 0)
                                    {
                                        // Only the first matching row is changed, with the
                                        // ComboBox's current SelectedValue as the new
                                        // defaultValue.
                                        dtSet.Rows[0]["defaultValue"] = (ctls[0] as ComboBox).SelectedValue;
                                        myAdapter.Update(dtSet);
                                    }
                                    else
                                    {
                                        // With no saved row yet, a new one is built from the
                                        // definition, DLLCoid and operator, and Update inserts it.
                                        DataRow newRow = dtSet.NewRow();
                                        newRow["controlid"] = dr["id"];
                                        newRow["controlName"] = dr["controlName"];
                                        newRow["modid"] = this.DLLCoid;
                                        newRow["operatorid"] = this.OperatorId;
                                        newRow["defaultValue"] = (ctls[0] as ComboBox).SelectedValue;
                                        dtSet.Rows.Add(newRow);
                                        myAdapter.Update(dtSet);
                                    }
                                }
                            }
                        }
                    }
                }
            }
            catch
            {
            }
        }

        /// <summary>
        /// 重写Dispose方法释放组件
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            // components is released only on an explicit dispose, not from a finalizer; the base
            // class then releases the form itself.
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows 窗体设计器生成的代码

        /// <summary>
        /// 设计器支持所需的方法 - 不要
        /// 使用代码编辑器修改此方法的内容。
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormBase));
            this.defaultLookAndFeel1 = new DevExpress.LookAndFeel.DefaultLookAndFeel();
            this.SuspendLayout();
            // 
            // defaultLookAndFeel1
            // 
            this.defaultLookAndFeel1.LookAndFeel.SkinName = "Office 2010 Blue";
            this.Appearance.Font = new System.Drawing.Font("宋体", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.Appearance.Options.UseFont = true;
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 12F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(590, 395);
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.LookAndFeel.SkinName = "Office 2010 Blue";
            this.LookAndFeel.Style = DevExpress.LookAndFeel.LookAndFeelStyle.Office2003;
            this.Name = "FormBase";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "FormBase";
            this.FormClosed += new System.Windows.Forms.FormClosedEventHandler(this.FormBase_FormClosed);
            this.Load += new System.EventHandler(this.FormBase_Load);
            this.ResumeLayout(false);

        }
        #endregion
    }
}
