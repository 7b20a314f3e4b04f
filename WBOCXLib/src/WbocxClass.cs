/*
 * Declares the managed face of a COM ActiveX control: creating a WbocxClass makes the runtime
 * activate the COM class whose CLSID is the Guid below. Every member is an extern with no managed
 * body, so each call is forwarded by the runtime to the native object. Members reach callers
 * through the implemented interfaces rather than through a generated class interface, and events
 * arrive through _DWbocxEvents_Event via the named source interface. Many calls pair up by a
 * shared value, such as a window handle passed to an Add and a Remove method, a short skin index,
 * or an int theme handle.
 */
using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;
using System;
namespace WBOCXLib
{
    /// <summary>
    /// ComImport means `new WbocxClass()` performs COM activation by the Guid and throws a
    /// COMException if that class is not registered. FLicensed marks the class as licensed, so
    /// creation can depend on a license being available. The ComSourceInterfaces string is a
    /// null-separated list ended by a double null, which names exactly one event source interface
    /// here.
    /// </summary>
    [ComImport]
    [TypeLibType(TypeLibTypeFlags.FControl | TypeLibTypeFlags.FLicensed | TypeLibTypeFlags.FCanCreate)]
    [ClassInterface(ClassInterfaceType.None)]
    [ComSourceInterfaces("WBOCXLib._DWbocxEvents\0\0")]
    [Guid("6AC91CBD-DB47-406A-AF60-90F8150FA5B8")]
    public class WbocxClass : _DWbocx, Wbocx, _DWbocxEvents_Event
    {
        /// <summary>
        /// IDispatch callers identify members by these DispId numbers, so each one must equal the
        /// number the COM object itself assigns. Window handles cross the boundary as 32-bit int
        /// values in this signature and every other one in the class.
        /// </summary>
        [DispId(1)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern void AddExcludeHwnd(int hWnd);
        /// <summary>
        /// Pairs with RemoveIncludeList by the same handle. AddIncludeListEx takes the same
        /// argument but returns an int where this returns nothing.
        /// </summary>
        [DispId(2)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern void AddIncludeList(int hWnd);
        /// <summary>
        /// In COM interop a bool parameter is marshaled as a VARIANT_BOOL by default, which applies
        /// to every bool argument and return value in this class.
        /// </summary>
        [DispId(3)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern void DebugMode(bool Value);
        [DispId(4)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern void DetachWindow(int hWnd);
        [DispId(5)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern void DoMessageBox(bool Value);
        [DispId(6)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern void DoWindow(int hWnd);
        /// <summary>
        /// Returns the control's bool answer directly, so callers must check it rather than rely on
        /// an exception.
        /// </summary>
        [DispId(7)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern bool InitWB();
        /// <summary>
        /// The filename travels as a BSTR, and the short result is the only status the caller gets.
        /// ReloadUIS returns nothing, whereas ReloadUISEx returns an int.
        /// </summary>
        [DispId(8)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern short LoadUIS([MarshalAs(UnmanagedType.BStr)]string filename);
        [DispId(9)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern void RefreshWindow(int hWnd);
        [DispId(10)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern void ReloadUIS();
        [DispId(11)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern void RemoveExcludeHwnd(int hWnd);
        [DispId(12)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern void RemoveIncludeList(int hWnd);
        [DispId(13)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern void SetIncludeorExcludeMode(short mode);
        /// <summary>
        /// Takes a short mode, whereas SetRootPathStr passes a path string as a BSTR, giving two
        /// separate ways in.
        /// </summary>
        [DispId(14)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern void SetRootPath(short mode);
        [DispId(15)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern void SetRootPathStr([MarshalAs(UnmanagedType.BStr)]string Path);
        [DispId(16)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern void UndoWB();
        /// <summary>
        /// The native side receives the address of this one int and can write back through it.
        /// GetRealWindowRectEx has the same arguments but also returns an int.
        /// </summary>
        [DispId(17)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern void GetRealWindowRect(int hWnd, ref int r);
        [DispId(18)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern void SetWbHelp2Loc([MarshalAs(UnmanagedType.BStr)]string location);
        [DispId(19)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern void SetMenuSkinProp(bool on);
        /// <summary>
        /// The short index is the same kind of value that DestroySecondarySkin and AddPerWindowSkin
        /// take. LoadSecondarySkin2 has an identical signature under its own DispId.
        /// </summary>
        [DispId(20)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern short LoadSecondarySkin([MarshalAs(UnmanagedType.BStr)]string Skinname, short index);
        [DispId(21)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern short DestroySecondarySkin(short index);
        /// <summary>
        /// Binds a window to a skin by index, while RemovePerWindowSkin takes only the window
        /// handle and returns an int instead of a short.
        /// </summary>
        [DispId(22)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern short AddPerWindowSkin(short index, int hWnd);
        [DispId(23)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern int RemovePerWindowSkin(int hWnd);
        [DispId(24)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern void ExcludeExplorerBack(int hWnd);
        [DispId(25)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern void SetDllHandle(int handle);
        [DispId(26)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern void SetStretchMode(bool mode);
        [DispId(27)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern void EnableBansheeFix(bool setting);
        /// <summary>
        /// Pairs with RemoveAdditionalThread by handle, and both return an int.
        /// </summary>
        [DispId(28)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern int AddAdditionalThread(int hWnd);
        [DispId(29)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern int SupportMultiThread();
        [DispId(30)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern void EnableStatusSkin();
        [DispId(31)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern void ShowPreview([MarshalAs(UnmanagedType.BStr)]string Skinname);
        /// <summary>
        /// The query returns a bool, while SetWindowRollState takes a short state, so the values a
        /// caller reads and writes are not the same type. QueryAOTState and SetAOTState follow the
        /// same pattern.
        /// </summary>
        [DispId(32)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern bool QueryRollState(int hWnd);
        [DispId(33)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern void SetWindowRollState(int hWnd, short state);
        [DispId(34)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern bool QueryAOTState(int hWnd);
        [DispId(35)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern void SetAOTState(int hWnd, short state);
        [DispId(36)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern short LoadSecondarySkin2([MarshalAs(UnmanagedType.BStr)]string Skinname, short index);
        [DispId(37)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern void DisableWB2Features(short mode);
        /// <summary>
        /// The rectangle goes as a reference to a single int, and both device contexts go as int
        /// handles.
        /// </summary>
        [DispId(38)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern bool DrawSkinnedItem(ref int rect, short imgNo, short item, int hdc, int hdc2);
        /// <summary>
        /// The state is a short here, but DrawWindowFrameSafe takes it as an int.
        /// </summary>
        [DispId(39)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern void DrawWindowFrame(int hwndtoclone, int winstyleofwindow, int exstyleofwindow, short state, ref int rect, int hdc);
        /// <summary>
        /// This is the control's own member, so the call goes to the COM object and not to the
        /// Win32 function of the same name.
        /// </summary>
        [DispId(40)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern int GetSysColor(short nIndex);
        /// <summary>
        /// Returns an int status, as does StopSkinning.
        /// </summary>
        [DispId(41)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern int StartSkinning();
        [DispId(42)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern int ReloadUISEx();
        [DispId(43)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern int AddExcludeHwndEx(int hWnd);
        [DispId(44)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern int AddIncludeListEx(int hWnd);
        [DispId(45)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern int ExcludeExplorerBackEx(int hWnd);
        [DispId(46)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern int GetRealWindowRectEx(int hWnd, ref int r);
        [DispId(47)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern int StopSkinning();
        /// <summary>
        /// Same as DrawSkinnedItem, but with a leading int index, and it returns an int instead of
        /// a bool.
        /// </summary>
        [DispId(48)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern int DrawSkinnedItemEx(int index, ref int rect, short imgNo, short item, int hdc, int hdc2);
        [DispId(49)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern void SetFocusMode(bool mode);
        [DispId(50)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern void SetToolWindowMode(bool mode);
        /// <summary>
        /// The gamma is passed as a 4-byte float.
        /// </summary>
        [DispId(51)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern void SetGamma(float gamma);
        [DispId(52)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern void EnableColouring(bool mode);
        /// <summary>
        /// All four colour components are shorts, sent in the order blend, red, green, blue.
        /// </summary>
        [DispId(53)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern void SetColourValues(short blend, short red, short green, short blue);
        [DispId(54)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern void PreventBackgroundSkinning(int hWnd);
        /// <summary>
        /// Takes the rectangle as four separate by-value ints instead of the ref int used by
        /// DrawSkinnedItemEx, so nothing is written back to the caller.
        /// </summary>
        [DispId(55)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern int DrawSkinnedItemExSafe(int index, int left, int top, int right, int bottom, short imgNo, short item, int hdc, int hdc2);
        /// <summary>
        /// Takes the frame rectangle as four by-value ints instead of the ref int used by
        /// DrawWindowFrame.
        /// </summary>
        [DispId(56)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern void DrawWindowFrameSafe(int hwndtoclone, int winstyleofwindow, int exstyleofwindow, int state, int left, int top, int right, int bottom, int hdc);
        [DispId(57)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern void SetUnicode(bool unicode);
        /// <summary>
        /// The section name goes as a BSTR, and the int result is a handle. CloseThemeHandle,
        /// DrawThemePart and SetWindowTheme each take an int handle parameter.
        /// </summary>
        [DispId(58)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern int GetThemeHandle([MarshalAs(UnmanagedType.BStr)]string sectionName);
        [DispId(59)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern void CloseThemeHandle(int handle);
        /// <summary>
        /// The caption goes as a BSTR, and the bool result is the control's own success value.
        /// </summary>
        [DispId(60)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern bool DrawThemePart(int handle, int x, int y, int width, int height, int frame, int DC, [MarshalAs(UnmanagedType.BStr)]string caption);
        /// <summary>
        /// Draws into a device context the caller supplies, passed as an int along with width and
        /// height.
        /// </summary>
        [DispId(61)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern void PreviewSkinToDC([MarshalAs(UnmanagedType.BStr)]string skin, int DC, int width, int height);
        [DispId(62)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern void UseToolbarBackground(int hWnd);
        [DispId(63)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern void SetColourMode(bool mode);
        [DispId(64)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern void EnableSpecialBackgroundSupport(int hWnd);
        /// <summary>
        /// The percentage is passed as a plain int, and the signature sets no range on it.
        /// </summary>
        [DispId(65)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern void EnableMenuExpansion(int percent);
        [DispId(66)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern void ForceBackgrounds(bool toggle);
        [DispId(67)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern void UxThemeEmulation(bool toggle);
        /// <summary>
        /// SkinAllThreadsOff is a separate parameterless call, rather than a bool argument on this
        /// one.
        /// </summary>
        [DispId(68)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern void SkinAllThreads();
        /// <summary>
        /// Binds a window to an int theme handle and returns an int status.
        /// </summary>
        [DispId(69)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern int SetWindowTheme(int hWnd, int themehandle);
        [DispId(70)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern void ForceSystemColours(bool Value);
        /// <summary>
        /// This is the control's own member, so the call goes to the COM object, not to the Win32
        /// function of the same name.
        /// </summary>
        [DispId(71)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern int AnimateWindow(int m_hWnd, int dwTime, int flags);
        [DispId(72)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern int ToggleRegionMode(bool mode);
        [DispId(73)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern void SetWB4FileDirectory([MarshalAs(UnmanagedType.BStr)]string Path);
        [DispId(74)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern void StrictThreadManagement(bool toggle);
        [DispId(75)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern void SkinMenuBarsWithoutCaptions();
        [DispId(76)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern void SkinAllThreadsOff();
        /// <summary>
        /// Takes an int version and returns an int, which is the only feedback the caller gets.
        /// </summary>
        [DispId(77)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern int SetVersionExpected(int version);
        /// <summary>
        /// Like GetRealWindowRect, the result comes back through a reference to a single int.
        /// GetWindowRectValue instead returns one int chosen by an index, with nothing written
        /// back.
        /// </summary>
        [DispId(78)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern int GetWindowRect(int h, ref int r);
        /// <summary>
        /// Same shape as GetWindowRect, but the ref int here carries the rectangle in to the
        /// control.
        /// </summary>
        [DispId(79)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern int SetAbsoluteRect(int h, ref int r);
        [DispId(80)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern int SetSkinningMode(int mode);
        [DispId(81)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern int PreventFontOverride(int hWnd);
        /// <summary>
        /// The layout name goes as a BSTR. RemoveDialogLayout undoes this by handle alone.
        /// </summary>
        [DispId(82)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern int SetDialogLayout(int hWnd, [MarshalAs(UnmanagedType.BStr)]string LayoutName);
        [DispId(83)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern int RemoveDialogLayout(int hWnd);
        [DispId(84)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern int AddExcludedHwndAndChildren(int hWnd);
        [DispId(85)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern int GetFontForObject(int type);
        /// <summary>
        /// Takes a short state where GetFontForObject has none; GetFontForObjectEx adds the same
        /// state argument.
        /// </summary>
        [DispId(86)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern int GetColourForObject(int type, short state);
        [DispId(87)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern int GetFontForObjectEx(int type, short state);
        [DispId(88)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern int GetWindowRectValue(int hWnd, int index);
        [DispId(89)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern int RemoveAdditionalThread(int hWnd);
        /// <summary>
        /// Takes a handle and a bool and returns an int status.
        /// </summary>
        [DispId(90)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern int SetSpecialFrameMode(int hWnd, bool mode);
        /// <summary>
        /// -552 is the standard OLE dispatch id for an About box, so containers can call it without
        /// knowing the control's own numbering.
        /// </summary>
        [DispId(-552)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern void AboutBox();
    }
}
