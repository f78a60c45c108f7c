/*
 * Lets a caller decide whether to go ahead when a given process has more than one visible, titled
 * top-level window. GetOpenWindowsFromPID runs EnumWindows, and enumWindowsInternal collects the
 * titles of that process's windows into a shared dictionary. AreAllDialogsClosed lists those
 * titles in dlgOpenDialogs and turns the chosen radio button into true or false. A per-user
 * registry value can skip the whole check, and one dialog choice sets that value.
 */
#pragma warning disable CA1422, IDE1006, IDE0060, RSB1
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using System.Text;
using System.Collections.Generic;
using IPROGetICOpenDialogs.My;
using Microsoft.Win32;
using Microsoft.VisualBasic;
using System.Windows.Forms;


namespace IPROGetICOpenDialogs;

public class GetICOpenWindows
{
    /// <summary>
    /// Callback shape EnumWindows expects; returning false would stop the enumeration early.
    /// </summary>
    private delegate bool EnumWindowsProc(IntPtr hWnd, int lParam);

    public struct RECT
    {
        private int _Left;
        private int _Top;
        private int _Right;
        private int _Bottom;
    }

    public struct WINDOWINFO
    {
        public int cbSize;
        public RECT rcWindow;
        public RECT rcClient;
        public int dwStyle;
        public int dwExStyle;
        public uint dwWindowStatus;
        public uint cxWindowBorders;
        public uint cyWindowBorders;
        public ushort atomWindowType;
        public short wCreatorVersion;
    }

    [DllImport("USER32.DLL")]
    private static extern IntPtr GetShellWindow();

    [DllImport("USER32.DLL")]
    private static extern int GetWindowText(IntPtr hWnd, StringBuilder lpString, int nMaxCount);

    [DllImport("USER32.DLL")]
    private static extern int GetWindowTextLength(IntPtr hWnd);

    [DllImport("user32.dll", SetLastError = true)]
    public static extern bool GetWindowInfo(IntPtr hwnd, ref WINDOWINFO pwi);

    [DllImport("user32.dll", SetLastError = true)]
    private static extern uint GetWindowThreadProcessId(IntPtr hWnd, out uint lpdwProcessId);

    [DllImport("USER32.DLL")]
    private static extern bool IsWindowVisible(IntPtr hWnd);

    [DllImport("USER32.DLL")]
    private static extern bool EnumWindows(EnumWindowsProc enumFunc, int lParam);

    /// <summary>
    /// Shell desktop window, read once in the constructor so the callback can skip it.
    /// </summary>
    private IntPtr hShellWindow;

    /// <summary>
    /// Result buffer shared across calls: GetOpenWindowsFromPID clears and refills this same
    /// instance and returns it, so a result held from an earlier call changes on the next one.
    /// </summary>
    private Dictionary<IntPtr, string> dictWindows;

    /// <summary>
    /// Process id the callback filters on; it is set before EnumWindows runs because the callback's
    /// lParam carries nothing.
    /// </summary>
    private int currentProcessID;

    public GetICOpenWindows()
    {
        hShellWindow = GetShellWindow();
        dictWindows = new Dictionary<IntPtr, string>();
    }

    /// <summary>
    /// Returns true when the caller may proceed: the check is disabled, the process has at most one
    /// titled visible window, or the user picks the run or disable option.
    /// </summary>
    public bool AreAllDialogsClosed(int iProcessID)
    {
        bool result = default;
        if (IsMultiActionAllowed())
        {
            result = true;
        }
        else
        {
            IDictionary<IntPtr, string> openWindowsFromPID = GetOpenWindowsFromPID(iProcessID);
            if (openWindowsFromPID.Count > 1)
            {
                var openDialogs = new dlgOpenDialogs();


                foreach (var item in openWindowsFromPID.Values)
                {
                    openDialogs.ListDialogs.Items.Add(item);
                }
                // Pairs with the Count > 1 test: with three collected titles, all three are added
                // and the last one enumerated is dropped, so two are shown.
                openDialogs.ListDialogs.Items.RemoveAt(checked(openDialogs.ListDialogs.Items.Count - 1));
                // Only Button1 sets OK; closing the dialog any other way counts as cancel.
                if (openDialogs.ShowDialog() == DialogResult.OK)
                {
                    // CheckCancel starts checked, so pressing the button without changing the
                    // choice returns false.
                    if (openDialogs.CheckCancel.Checked)
                    {
                        result = false;
                    }
                    else if (openDialogs.CheckExecuteTool.Checked)
                    {
                        result = true;
                    }
                    else if (openDialogs.CheckDisableSetting.Checked)
                    {
                        // Stores the opt-out, so later calls return true without enumerating.
                        SetMultiActionAllowed(true);
                        result = true;
                    }
                }
                else
                {
                    result = false;
                }
            }
            else
            {
                result = true;
            }
        }

        return result;
    }

    public IDictionary<IntPtr, string> GetOpenWindowsFromPID(int processID)
    {
        // Clearing first matters because Add in the callback throws on a handle already present.
        dictWindows.Clear();
        currentProcessID = processID;
        // EnumWindows invokes the callback for each top-level window before it returns, so
        // dictWindows is complete here.
        EnumWindows(enumWindowsInternal, 0);
        return dictWindows;
    }

    private bool enumWindowsInternal(IntPtr hWnd, int lParam)
    {
        checked
        {
            if (!(hWnd == hShellWindow))
            {
                if (!IsWindowVisible(hWnd))
                {
                    return true;
                }

                uint lpdwProcessId;
                // Windows with no title are skipped before the process id is checked.
                int windowTextLength = GetWindowTextLength(hWnd);
                if (windowTextLength == 0)
                {
                    return true;
                }

                GetWindowThreadProcessId(hWnd, out lpdwProcessId);
                if (!(lpdwProcessId == currentProcessID))
                {
                    return true;
                }

                StringBuilder stringBuilder = new StringBuilder(windowTextLength);
                // nMaxCount is one more than the title length to leave room for the terminating
                // null GetWindowText writes.
                GetWindowText(hWnd, stringBuilder, windowTextLength + 1);
                dictWindows.Add(hWnd, stringBuilder.ToString());
            }

            return true;
        }
    }

    /// <summary>
    /// Returns true when EnableMultiDialogs is non-zero. A missing key gives false. Any exception,
    /// such as a value that cannot be compared with 0, gives true, so a registry failure turns the
    /// check off instead of blocking.
    /// </summary>
    private bool IsMultiActionAllowed()
    {
        bool result = false;
        try
        {
            RegistryKey registryKey = MyProject.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\IronPROXT\\");
            if (registryKey != null)
            {
                object objectValue = RuntimeHelpers.GetObjectValue(registryKey.GetValue("EnableMultiDialogs"));
                if (Operators.ConditionalCompareObjectNotEqual(objectValue, 0, false))
                {
                    result = true;
                }
            }
        }
        catch (Exception projectError)
        {
            ProjectData.SetProjectError(projectError);
            result = true;
            ProjectData.ClearProjectError();
        }

        return result;
    }

    private void SetMultiActionAllowed(bool bValue)
    {
        try
        {
            RegistryKey registryKey = MyProject.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\IronPROXT\\", true);
            if (registryKey != null)
            {
                // Val(True) is -1, and Math.Abs turns it into 1, so true is stored as 1 and false
                // as 0. A double passed to SetValue is stored as a string, which the comparison in
                // IsMultiActionAllowed still reads as a number. If the key is absent, nothing is
                // written.
                registryKey.SetValue("EnableMultiDialogs", Math.Abs(Conversion.Val(bValue)));
            }
        }
        catch (Exception projectError)
        {
            ProjectData.SetProjectError(projectError);
            ProjectData.ClearProjectError();
        }
    }
}
