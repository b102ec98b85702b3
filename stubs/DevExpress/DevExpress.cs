// Stand-in for the few DevExpress WinForms members CommonLib/data/FormBase.cs uses (DevExpress is a
// commercial UI suite that can't be had): a plain form with its look-and-feel settings kept as set.
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace DevExpress.LookAndFeel
{
    public enum LookAndFeelStyle
    {
        Flat,
        UltraFlat,
        Style3D,
        Office2003,
        WindowsXP,
        Skin
    }

    /// <summary>The skin and style a form is drawn in.</summary>
    public class UserLookAndFeel
    {
        public string SkinName { get; set; } = "DevExpress Style";
        public LookAndFeelStyle Style { get; set; } = LookAndFeelStyle.Skin;
    }

    /// <summary>The application's default look and feel, as a designer component.</summary>
    public class DefaultLookAndFeel : Component
    {
        public UserLookAndFeel LookAndFeel { get; } = new UserLookAndFeel();
    }
}

namespace DevExpress.Skins
{
    public static class SkinManager
    {
        /// <summary>Whether forms draw their frames with the skin.</summary>
        public static bool FormSkinsEnabled { get; private set; }

        public static void EnableFormSkins()
        {
            FormSkinsEnabled = true;
        }
    }
}

namespace DevExpress.Utils
{
    public class AppearanceOptions
    {
        public bool UseFont { get; set; }
    }

    /// <summary>A form's appearance: its font, used where Options.UseFont is set.</summary>
    public class AppearanceObject
    {
        private readonly Control m_owner;
        private Font m_font;

        public AppearanceObject(Control owner)
        {
            m_owner = owner;
        }

        public AppearanceOptions Options { get; } = new AppearanceOptions();

        public Font Font
        {
            get { return m_font ?? m_owner.Font; }
            set
            {
                m_font = value;
                m_owner.Font = value;
            }
        }
    }
}

namespace DevExpress.XtraEditors
{
    /// <summary>A form with DevExpress's appearance and look-and-feel settings.</summary>
    public class XtraForm : Form
    {
        public XtraForm()
        {
            Appearance = new DevExpress.Utils.AppearanceObject(this);
        }

        public DevExpress.Utils.AppearanceObject Appearance { get; }
        public DevExpress.LookAndFeel.UserLookAndFeel LookAndFeel { get; } = new DevExpress.LookAndFeel.UserLookAndFeel();
    }
}
