/*
 * Declares the COM interop view of the skinning control. _DWbocx is a pure IDispatch interface of
 * 91 methods, numbered 1 through 90 plus -552, so each call becomes an IDispatch::Invoke with the
 * listed DispId and VARIANT-packed arguments. Wbocx joins that interface with the event view, and
 * its CoClass attribute lets C# code write new Wbocx() to create a WbocxClass. _DWbocxEvents is
 * the control's source interface, and _DWbocxEvents_Event, through ComEventInterface, hands event
 * wiring to _DWbocxEvents_EventProvider, which holds the connection point and its sinks.
 */
using System.Runtime.InteropServices;

namespace WBOCXLib
{
    /// <summary>
    /// The control's dispatch interface. Calls go through IDispatch by DispId, so each method
    /// carries the same DispId as its counterpart in WbocxClass. The IID is this assembly's own:
    /// the registered type library's IID for this interface was not at hand.
    /// </summary>
    [ComImport]
    [Guid("A3F2C6D1-5B7E-4C89-9E21-7D4F0B6A8C35")]
    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    [TypeLibType(TypeLibTypeFlags.FDispatchable)]
    public interface _DWbocx
    {
        /// <summary>
        /// On a dispatch interface, Invoke finds a method by its number, so declaration order plays
        /// no part in calls. Changing a DispId here redirects a call, and moving a line does not.
        /// </summary>
        [DispId(1)]
        void AddExcludeHwnd(int hWnd);
        [DispId(2)]
        void AddIncludeList(int hWnd);
        /// <summary>
        /// A bool on a dispatch interface is packed as VARIANT_BOOL, so true reaches the control as
        /// -1 and false as 0.
        /// </summary>
        [DispId(3)]
        void DebugMode(bool Value);
        /// <summary>
        /// hWnd and hdc parameters throughout are plain 32-bit ints packed as VT_I4, with no handle
        /// type involved in marshaling.
        /// </summary>
        [DispId(4)]
        void DetachWindow(int hWnd);
        [DispId(5)]
        void DoMessageBox(bool Value);
        [DispId(6)]
        void DoWindow(int hWnd);
        [DispId(7)]
        bool InitWB();
        /// <summary>
        /// The string is marshaled as a BSTR, and a null C# string arrives as a null BSTR. The
        /// short result comes back as a 16-bit VT_I2.
        /// </summary>
        [DispId(8)]
        short LoadUIS([MarshalAs(UnmanagedType.BStr)]string filename);
        [DispId(9)]
        void RefreshWindow(int hWnd);
        [DispId(10)]
        void ReloadUIS();
        [DispId(11)]
        void RemoveExcludeHwnd(int hWnd);
        [DispId(12)]
        void RemoveIncludeList(int hWnd);
        /// <summary>
        /// short parameters are 16-bit VT_I2 values, so an int above 32767 must be cast before it
        /// can be passed, and the cast wraps: 40000 becomes -25536.
        /// </summary>
        [DispId(13)]
        void SetIncludeorExcludeMode(short mode);
        [DispId(14)]
        void SetRootPath(short mode);
        [DispId(15)]
        void SetRootPathStr([MarshalAs(UnmanagedType.BStr)]string Path);
        [DispId(16)]
        void UndoWB();
        /// <summary>
        /// r is passed by reference as one VT_I4, so whatever the control stores there is copied
        /// back into the caller's int variable after the call.
        /// </summary>
        [DispId(17)]
        void GetRealWindowRect(int hWnd, ref int r);
        [DispId(18)]
        void SetWbHelp2Loc([MarshalAs(UnmanagedType.BStr)]string location);
        [DispId(19)]
        void SetMenuSkinProp(bool on);
        [DispId(20)]
        short LoadSecondarySkin([MarshalAs(UnmanagedType.BStr)]string Skinname, short index);
        [DispId(21)]
        short DestroySecondarySkin(short index);
        [DispId(22)]
        short AddPerWindowSkin(short index, int hWnd);
        [DispId(23)]
        int RemovePerWindowSkin(int hWnd);
        [DispId(24)]
        void ExcludeExplorerBack(int hWnd);
        [DispId(25)]
        void SetDllHandle(int handle);
        [DispId(26)]
        void SetStretchMode(bool mode);
        [DispId(27)]
        void EnableBansheeFix(bool setting);
        [DispId(28)]
        int AddAdditionalThread(int hWnd);
        [DispId(29)]
        int SupportMultiThread();
        [DispId(30)]
        void EnableStatusSkin();
        [DispId(31)]
        void ShowPreview([MarshalAs(UnmanagedType.BStr)]string Skinname);
        [DispId(32)]
        bool QueryRollState(int hWnd);
        [DispId(33)]
        void SetWindowRollState(int hWnd, short state);
        [DispId(34)]
        bool QueryAOTState(int hWnd);
        [DispId(35)]
        void SetAOTState(int hWnd, short state);
        [DispId(36)]
        short LoadSecondarySkin2([MarshalAs(UnmanagedType.BStr)]string Skinname, short index);
        [DispId(37)]
        void DisableWB2Features(short mode);
        /// <summary>
        /// Returns bool, while DrawSkinnedItemEx at DispId 48 adds a leading index and returns int.
        /// Both take rect by reference.
        /// </summary>
        [DispId(38)]
        bool DrawSkinnedItem(ref int rect, short imgNo, short item, int hdc, int hdc2);
        [DispId(39)]
        void DrawWindowFrame(int hwndtoclone, int winstyleofwindow, int exstyleofwindow, short state, ref int rect, int hdc);
        [DispId(40)]
        int GetSysColor(short nIndex);
        [DispId(41)]
        int StartSkinning();
        /// <summary>
        /// This member and those at DispIds 43 to 46 return an int. Their counterparts at DispIds
        /// 10, 1, 2, 24 and 17 return nothing.
        /// </summary>
        [DispId(42)]
        int ReloadUISEx();
        [DispId(43)]
        int AddExcludeHwndEx(int hWnd);
        [DispId(44)]
        int AddIncludeListEx(int hWnd);
        [DispId(45)]
        int ExcludeExplorerBackEx(int hWnd);
        [DispId(46)]
        int GetRealWindowRectEx(int hWnd, ref int r);
        [DispId(47)]
        int StopSkinning();
        [DispId(48)]
        int DrawSkinnedItemEx(int index, ref int rect, short imgNo, short item, int hdc, int hdc2);
        [DispId(49)]
        void SetFocusMode(bool mode);
        [DispId(50)]
        void SetToolWindowMode(bool mode);
        [DispId(51)]
        void SetGamma(float gamma);
        [DispId(52)]
        void EnableColouring(bool mode);
        [DispId(53)]
        void SetColourValues(short blend, short red, short green, short blue);
        [DispId(54)]
        void PreventBackgroundSkinning(int hWnd);
        /// <summary>
        /// Unlike DispId 48, the rectangle goes as four separate by-value ints, so nothing is
        /// written back to the caller.
        /// </summary>
        [DispId(55)]
        int DrawSkinnedItemExSafe(int index, int left, int top, int right, int bottom, short imgNo, short item, int hdc, int hdc2);
        /// <summary>
        /// state is an int here but a short at DispId 39, and the rectangle is passed by value
        /// instead of through ref int rect.
        /// </summary>
        [DispId(56)]
        void DrawWindowFrameSafe(int hwndtoclone, int winstyleofwindow, int exstyleofwindow, int state, int left, int top, int right, int bottom, int hdc);
        [DispId(57)]
        void SetUnicode(bool unicode);
        [DispId(58)]
        int GetThemeHandle([MarshalAs(UnmanagedType.BStr)]string sectionName);
        [DispId(59)]
        void CloseThemeHandle(int handle);
        [DispId(60)]
        bool DrawThemePart(int handle, int x, int y, int width, int height, int frame, int DC, [MarshalAs(UnmanagedType.BStr)]string caption);
        [DispId(61)]
        void PreviewSkinToDC([MarshalAs(UnmanagedType.BStr)]string skin, int DC, int width, int height);
        [DispId(62)]
        void UseToolbarBackground(int hWnd);
        [DispId(63)]
        void SetColourMode(bool mode);
        [DispId(64)]
        void EnableSpecialBackgroundSupport(int hWnd);
        [DispId(65)]
        void EnableMenuExpansion(int percent);
        [DispId(66)]
        void ForceBackgrounds(bool toggle);
        [DispId(67)]
        void UxThemeEmulation(bool toggle);
        [DispId(68)]
        void SkinAllThreads();
        [DispId(69)]
        int SetWindowTheme(int hWnd, int themehandle);
        [DispId(70)]
        void ForceSystemColours(bool Value);
        [DispId(71)]
        int AnimateWindow(int m_hWnd, int dwTime, int flags);
        [DispId(72)]
        int ToggleRegionMode(bool mode);
        [DispId(73)]
        void SetWB4FileDirectory([MarshalAs(UnmanagedType.BStr)]string Path);
        [DispId(74)]
        void StrictThreadManagement(bool toggle);
        [DispId(75)]
        void SkinMenuBarsWithoutCaptions();
        [DispId(76)]
        void SkinAllThreadsOff();
        [DispId(77)]
        int SetVersionExpected(int version);
        [DispId(78)]
        int GetWindowRect(int h, ref int r);
        [DispId(79)]
        int SetAbsoluteRect(int h, ref int r);
        [DispId(80)]
        int SetSkinningMode(int mode);
        [DispId(81)]
        int PreventFontOverride(int hWnd);
        [DispId(82)]
        int SetDialogLayout(int hWnd, [MarshalAs(UnmanagedType.BStr)]string LayoutName);
        [DispId(83)]
        int RemoveDialogLayout(int hWnd);
        [DispId(84)]
        int AddExcludedHwndAndChildren(int hWnd);
        [DispId(85)]
        int GetFontForObject(int type);
        [DispId(86)]
        int GetColourForObject(int type, short state);
        [DispId(87)]
        int GetFontForObjectEx(int type, short state);
        /// <summary>
        /// Returns one int chosen by index instead of filling a by-reference argument as DispIds 46
        /// and 78 do.
        /// </summary>
        [DispId(88)]
        int GetWindowRectValue(int hWnd, int index);
        [DispId(89)]
        int RemoveAdditionalThread(int hWnd);
        [DispId(90)]
        int SetSpecialFrameMode(int hWnd, bool mode);
        /// <summary>
        /// -552 is the standard ActiveX dispatch ID for showing an About box, so containers can
        /// invoke it without knowing this interface. It lies outside the 1 to 90 run.
        /// </summary>
        [DispId(-552)]
        void AboutBox();
    }

    /// <summary>The coclass interface: creating it creates WbocxClass.</summary>
    [ComImport]
    [Guid("A3F2C6D1-5B7E-4C89-9E21-7D4F0B6A8C35")]
    [CoClass(typeof(WbocxClass))]
    public interface Wbocx : _DWbocx, _DWbocxEvents_Event
    {
    }

    /// <summary>The control's event (source) interface; it declares no events.</summary>
    [ComImport]
    [Guid("0474D00E-ED7F-4817-B850-ED42A71244A4")]
    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDispatchable)]
    public interface _DWbocxEvents
    {
    }

    /// <summary>The managed event view of _DWbocxEvents, served by _DWbocxEvents_EventProvider.</summary>
    [ComEventInterface(typeof(_DWbocxEvents), typeof(_DWbocxEvents_EventProvider))]
    [TypeLibType(TypeLibTypeFlags.FHidden)]
    public interface _DWbocxEvents_Event
    {
    }
}
