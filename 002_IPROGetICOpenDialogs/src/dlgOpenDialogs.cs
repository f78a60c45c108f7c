/*
 * Modal form that shows window titles filled in by AreAllDialogsClosed and offers three mutually
 * exclusive radio buttons, with cancel preselected. Its only button sets DialogResult.OK and
 * closes the form. Before building its controls, it switches the thread's UI culture to a per-user
 * registry Language value, so localized resources applied in InitializeComponent load in that
 * language. The form's screen position is restored from per-user VB settings on Load and saved
 * back on FormClosing.
 */
#pragma warning disable IDE1006, CA1303, RSB1, IDE0060, CA1416
using Microsoft.VisualBasic.CompilerServices;
using Microsoft.VisualBasic;
using IPROGetICOpenDialogs.My;
using Microsoft.Win32;
using System;
using System.ComponentModel;
using System.Diagnostics;
using System.Drawing;
using System.Runtime.CompilerServices;
using System.Windows.Forms;
using System.Globalization;
using System.Threading;

namespace IPROGetICOpenDialogs;

[DesignerGenerated]
public class dlgOpenDialogs : Form
{
    private IContainer components;

    [DebuggerNonUserCode]
    protected override void Dispose(bool disposing)
    {
        try
        {
            if (disposing)
            {
                if (components != null)
                {
                    components!.Dispose();
                }
            }
        }
        finally
        {
            base.Dispose(disposing);
        }
    }

    /// <summary>
    /// Text, sizes and positions come from the form's resources through ApplyResources, so they
    /// follow whichever CurrentUICulture is active when this runs. ListDialogs uses
    /// SelectionMode.None, so the titles are display only.
    /// </summary>
    [System.Diagnostics.DebuggerStepThrough]
    private void InitializeComponent()
    {
        ComponentResourceManager resourceManager = new ComponentResourceManager(typeof(dlgOpenDialogs));
        Label1 = new Label();
        ListDialogs = new ListBox();
        Label2 = new Label();
        Label3 = new Label();
        CheckDisableSetting = new RadioButton();
        CheckExecuteTool = new RadioButton();
        CheckCancel = new RadioButton();
        Button1 = new Button();
        SuspendLayout();
        resourceManager.ApplyResources(Label1, "Label1");
        Label1.Name = "Label1";
        resourceManager.ApplyResources(ListDialogs, "ListDialogs");
        ListDialogs.FormattingEnabled = true;
        ListDialogs.Name = "ListDialogs";
        ListDialogs.SelectionMode = SelectionMode.None;
        resourceManager.ApplyResources(Label2, "Label2");
        Label2.Name = "Label2";
        resourceManager.ApplyResources(Label3, "Label3");
        Label3.Name = "Label3";
        resourceManager.ApplyResources(CheckDisableSetting, "CheckDisableSetting");
        CheckDisableSetting.Name = "CheckDisableSetting";
        CheckDisableSetting.UseVisualStyleBackColor = true;
        resourceManager.ApplyResources(CheckExecuteTool, "CheckExecuteTool");
        CheckExecuteTool.Name = "CheckExecuteTool";
        CheckExecuteTool.UseVisualStyleBackColor = true;
        resourceManager.ApplyResources(CheckCancel, "CheckCancel");
        CheckCancel.Checked = true;
        CheckCancel.Name = "CheckCancel";
        CheckCancel.TabStop = true;
        CheckCancel.UseVisualStyleBackColor = true;
        resourceManager.ApplyResources(Button1, "Button1");
        Button1.Name = "Button1";
        Button1.UseVisualStyleBackColor = true;
        resourceManager.ApplyResources(this, "$this");
        AutoScaleMode = AutoScaleMode.Font;
        Controls.Add(Button1);
        Controls.Add(CheckCancel);
        Controls.Add(CheckExecuteTool);
        Controls.Add(CheckDisableSetting);
        Controls.Add(Label3);
        Controls.Add(Label2);
        Controls.Add(ListDialogs);
        Controls.Add(Label1);
        FormBorderStyle = FormBorderStyle.FixedSingle;
        MaximizeBox = false;
        MinimizeBox = false;
        Name = "dlgOpenDialogs";
        ResumeLayout(false);
        PerformLayout();
    }

    /// <summary>
    /// Each control property wraps a backing field behind a synchronized setter.
    /// </summary>
    internal virtual Label Label1
    {
        get
        {
            return _Label1;
        }

        [System.Runtime.CompilerServices.MethodImpl(MethodImplOptions.Synchronized)]
        set
        {
            _Label1 = value;
        }
    }

    internal virtual ListBox ListDialogs
    {
        get
        {
            return _ListDialogs;
        }

        [System.Runtime.CompilerServices.MethodImpl(MethodImplOptions.Synchronized)]
        set
        {
            _ListDialogs = value;
        }
    }

    internal virtual Label Label2
    {
        get
        {
            return _Label2;
        }

        [System.Runtime.CompilerServices.MethodImpl(MethodImplOptions.Synchronized)]
        set
        {
            _Label2 = value;
        }
    }

    internal virtual Label Label3
    {
        get
        {
            return _Label3;
        }

        [System.Runtime.CompilerServices.MethodImpl(MethodImplOptions.Synchronized)]
        set
        {
            _Label3 = value;
        }
    }

    internal virtual RadioButton CheckDisableSetting
    {
        get
        {
            return _CheckDisableSetting;
        }

        [System.Runtime.CompilerServices.MethodImpl(MethodImplOptions.Synchronized)]
        set
        {
            _CheckDisableSetting = value;
        }
    }

    internal virtual RadioButton CheckExecuteTool
    {
        get
        {
            return _CheckExecuteTool;
        }

        [System.Runtime.CompilerServices.MethodImpl(MethodImplOptions.Synchronized)]
        set
        {
            _CheckExecuteTool = value;
        }
    }

    internal virtual RadioButton CheckCancel
    {
        get
        {
            return _CheckCancel;
        }

        [System.Runtime.CompilerServices.MethodImpl(MethodImplOptions.Synchronized)]
        set
        {
            _CheckCancel = value;
        }
    }

    internal virtual Button Button1
    {
        get
        {
            return _Button1;
        }

        // Moves the Click handler from the old button to the new one, so whenever the control is
        // replaced, Button1_Click stays attached once.
        [System.Runtime.CompilerServices.MethodImpl(MethodImplOptions.Synchronized)]
        set
        {
            EventHandler value2 = Button1_Click;
            Button button = _Button1;
            if (button != null)
            {
                button.Click -= value2;
            }

            _Button1 = value;
            button = _Button1;
            if (button != null)
            {
                button.Click += value2;
            }
        }
    }

    [DebuggerBrowsable(DebuggerBrowsableState.Never)]
    [System.Runtime.CompilerServices.AccessedThroughProperty("Label1")]
    private Label _Label1;

    [DebuggerBrowsable(DebuggerBrowsableState.Never)]
    [System.Runtime.CompilerServices.AccessedThroughProperty("ListDialogs")]
    private ListBox _ListDialogs;

    [DebuggerBrowsable(DebuggerBrowsableState.Never)]
    [System.Runtime.CompilerServices.AccessedThroughProperty("Label2")]
    private Label _Label2;

    [DebuggerBrowsable(DebuggerBrowsableState.Never)]
    [System.Runtime.CompilerServices.AccessedThroughProperty("Label3")]
    private Label _Label3;

    [DebuggerBrowsable(DebuggerBrowsableState.Never)]
    [System.Runtime.CompilerServices.AccessedThroughProperty("CheckDisableSetting")]
    private RadioButton _CheckDisableSetting;

    [DebuggerBrowsable(DebuggerBrowsableState.Never)]
    [System.Runtime.CompilerServices.AccessedThroughProperty("CheckExecuteTool")]
    private RadioButton _CheckExecuteTool;

    [DebuggerBrowsable(DebuggerBrowsableState.Never)]
    [System.Runtime.CompilerServices.AccessedThroughProperty("CheckCancel")]
    private RadioButton _CheckCancel;

    [DebuggerBrowsable(DebuggerBrowsableState.Never)]
    [System.Runtime.CompilerServices.AccessedThroughProperty("Button1")]
    private Button _Button1;

    /// <summary>
    /// setActiveLanguage must run before InitializeComponent, or the resources would load in the
    /// previous culture.
    /// </summary>
    public dlgOpenDialogs()
    {
        Load += dlgOpenDialogs_Load;
        FormClosing += dlgOpenDialogs_FormClosing;
        setActiveLanguage();
        InitializeComponent();
    }

    private void dlgOpenDialogs_Load(object sender, EventArgs e)
    {
        // The current position is the default, so with nothing saved yet the form keeps its
        // designed place. Val reads the leading numeric text, so a saved "120" gives 120 and a
        // non-numeric value gives 0. The checked cast throws if the rounded value exceeds the int
        // range.
        base.Top = checked((int)Math.Round(Conversion.Val(Interaction.GetSetting("IronPROXT-OpenDialogs", "Dialog", "Top", this.Top.ToString()))));
        base.Left = checked((int)Math.Round(Conversion.Val(Interaction.GetSetting("IronPROXT-OpenDialogs", "Dialog", "Left", this.Left.ToString()))));
    }

    private void dlgOpenDialogs_FormClosing(object sender, FormClosingEventArgs e)
    {
        // Saved on every close, including cancel, so the next instance opens in the same spot.
        Interaction.SaveSetting("IronPROXT-OpenDialogs", "Dialog", "Top", this.Top.ToString());
        Interaction.SaveSetting("IronPROXT-OpenDialogs", "Dialog", "Left", this.Left.ToString());
    }

    /// <summary>
    /// A missing or empty Language leaves the culture unchanged. An unknown culture name makes
    /// CultureInfo throw, and that exception is swallowed, which also leaves the culture as it was.
    /// </summary>
    private void setActiveLanguage()
    {
        string languageName = "";
        try
        {
            RegistryKey registryKey = MyProject.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\IronPROXT\\");
            if (registryKey != null)
            {
                languageName = Conversions.ToString(registryKey.GetValue("Language"));
            }

            if (Operators.CompareString(languageName, "", false) != 0)
            {
                Thread.CurrentThread.CurrentUICulture = new CultureInfo(languageName);
            }
        }
        catch (Exception projectError)
        {
            ProjectData.SetProjectError(projectError);
            ProjectData.ClearProjectError();
        }
    }

    /// <summary>
    /// This is the only place that sets OK, which AreAllDialogsClosed needs before it reads the
    /// radio buttons.
    /// </summary>
    private void Button1_Click(object sender, EventArgs e)
    {
        DialogResult = DialogResult.OK;
        Close();
    }
}
