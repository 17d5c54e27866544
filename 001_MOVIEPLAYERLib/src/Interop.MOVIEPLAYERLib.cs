using System;
using System.Runtime.InteropServices;
namespace MOVIEPLAYERLib {
    /// <summary>
    /// Dispatch-only interface for the player control. With InterfaceIsIDispatch, each call goes
    /// through IDispatch.Invoke using the DispId on the member, so the order of declarations here
    /// has no effect, but changing a DispId sends the call to a different member. ComImport means
    /// the runtime supplies the implementation as a COM wrapper, and FHidden keeps the interface
    /// out of type-library browsers.
    /// </summary>
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDispatchable)]
    [Guid("4764E363-C107-4D2E-AEFD-50F8F8122375")]
    [ComImport]
    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface _DMoviePlayer {
        /// <summary>
        /// DispIds run without gaps from 47 to 117, with AboutBox at -552. A new member needs an id
        /// that matches the control's own type library, or Invoke will reach the wrong method or
        /// fail.
        /// </summary>
        [DispId(47)]
        void Play();
        [DispId(48)]
        void Stop();
        [DispId(49)]
        void Pause();
        [DispId(50)]
        void SetPos(double iPos);
        [DispId(51)]
        bool SnapShot([MarshalAs(UnmanagedType.BStr)] string strFileName);
        [DispId(52)]
        double GetPos();
        [DispId(53)]
        void SetPosByMilliSec(double iPos);
        [DispId(54)]
        double GetPosByMilliSec();
        [DispId(55)]
        void ResizeControl(short iwidth, short iheight);
        [DispId(56)]
        bool StepFrame(short iFrame);
        [DispId(57)]
        void DrawImage(float iXPos, float iYPos, short iStyle, [MarshalAs(UnmanagedType.BStr)] string strImageFile, [ComAliasName("stdole.OLE_COLOR")] uint clrTransparentColor, float iAlphaValue, short iSpeed);
        [DispId(58)]
        int SnapShot2HBITMAP();
        [DispId(59)]
        [return: MarshalAs(UnmanagedType.Interface)]
        stdole.StdPicture SnapShot2Picture();
        /// <summary>
        /// Dispatch passes these 15 arguments by position, from iXPos to iFormat. Reordering or
        /// inserting parameters here would hand values to the wrong slots without any compile
        /// error, for example font size landing in the font name.
        /// </summary>
        [DispId(60)]
        void DrawText(float iXPos, float iYPos, short iStyle, [MarshalAs(UnmanagedType.BStr)] string strText, short iFontSize, [MarshalAs(UnmanagedType.BStr)] string strFontName, bool bFontBold, bool bFontItalic, bool bFontUnderline, [ComAliasName("stdole.OLE_COLOR")] uint clrTextColor, [ComAliasName("stdole.OLE_COLOR")] uint clrBackgroundColor, [ComAliasName("stdole.OLE_COLOR")] uint clrTransparentColor, float iAlphaValue, short iSpeed, short iFormat);
        [DispId(61)]
        void ShowBitmapOnDrawText([MarshalAs(UnmanagedType.BStr)] string strImageFile, int iXPos, int iYPos);
        [DispId(62)]
        void ReleasePictureBox([MarshalAs(UnmanagedType.Interface)] stdole.StdPicture pic);
        [DispId(63)]
        bool SetMPEG1AudioChannel(short iValue);
        [DispId(64)]
        bool ChangePitch(short iPitch);
        [DispId(65)]
        bool ChangeTempo(short iTempo);
        [DispId(66)]
        bool SnapShot2ImageFile([MarshalAs(UnmanagedType.BStr)] string strImageFile, short iImageFormat);
        [DispId(67)]
        bool SetLayerValue(short iLayerNo, float iVideoLeft, float iVideoTop, float iVideoRight, float iVideoBottom, float iAlphaValue);
        [DispId(68)]
        bool AddLayer([MarshalAs(UnmanagedType.BStr)] string strVideoFile, float iVideoLeft, float iVideoTop, float iVideoRight, float iVideoBottom, float iAlphaValue, bool bHaveAudio);
        [DispId(69)]
        void ClearLayers();
        [DispId(70)]
        bool ChangeContrast(short iValue);
        [DispId(71)]
        bool ChangeBrightness(short iValue);
        [DispId(72)]
        bool ChangeInvertColor(bool bValue);
        [DispId(73)]
        bool ChangeSaturate(short iValue);
        [DispId(74)]
        bool ChangeHue(short iR, short iG, short iB);
        [DispId(75)]
        bool ChangeLightness(short iR, short iG, short iB);
        /// <summary>
        /// MarshalAs Struct sends pBuffer as a VARIANT, so a managed byte[] arrives as a SAFEARRAY
        /// of VT_UI1 inside it.
        /// </summary>
        [DispId(76)]
        void DrawImageFromByteArray(float iXPos, float iYPos, short iStyle, [MarshalAs(UnmanagedType.Struct)] object pBuffer, [ComAliasName("stdole.OLE_COLOR")] uint clrTransparentColor, float iAlphaValue, short iSpeed);
        [DispId(77)]
        void ShowBitmapByteArrayOnDrawText([MarshalAs(UnmanagedType.Struct)] object pBuffer, int iXPos, int iYPos);
        [DispId(78)]
        short GetAudioRendererCount();
        [DispId(79)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string GetAudioRendererName(short iIndex);
        [DispId(80)]
        void SetVideoWin2Owner(int nOwnerWnd);
        [DispId(81)]
        void SetVideoWin2PopUp(bool bValue);
        [DispId(82)]
        void SetVideoWnd2Caption([MarshalAs(UnmanagedType.BStr)] string strCaption);
        [DispId(83)]
        void SetVideoWnd2Pos(int iLeft, int iTop, int iwidth, int iheight);
        [DispId(84)]
        void SetVideoWin2Style(short iStyle);
        [DispId(85)]
        void SetVideoWin2AspectRatio(bool bEnable);
        [DispId(86)]
        void SetVideoWin2Show(bool bShow);
        /// <summary>
        /// The ref int is marshalled by reference, so the callee gets a pointer to that one int
        /// variable. iBufferLen and strFileType travel as separate arguments.
        /// </summary>
        [DispId(87)]
        bool LoadFromMemory(ref int pByteBuffer, int iBufferLen, [MarshalAs(UnmanagedType.BStr)] string strFileType);
        /// <summary>
        /// The buffer travels as a VARIANT, as in DrawImageFromByteArray, and its length is passed
        /// separately in iBufferLen.
        /// </summary>
        [DispId(88)]
        bool LoadFromByteArray([MarshalAs(UnmanagedType.Struct)] object ByteBuffer, int iBufferLen, [MarshalAs(UnmanagedType.BStr)] string strFileType);
        [DispId(89)]
        void ShowFullScreen(bool bFlag);
        [DispId(90)]
        void RegisterMsg();
        [DispId(91)]
        void UnRegisterMsg();
        [DispId(92)]
        bool IsFullScreen();
        [DispId(93)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string VOBGetStreamName(short iIndex);
        [DispId(94)]
        short VOBGetStreamCount();
        [DispId(95)]
        bool VOBSelectStream(short iStreamIndex);
        [DispId(96)]
        void DecoderAdd2BlackList([MarshalAs(UnmanagedType.BStr)] string strDecoderName);
        [DispId(97)]
        void DecoderAdd2WhiteList([MarshalAs(UnmanagedType.BStr)] string strDecoderName);
        [DispId(98)]
        void DecoderClearBlackList();
        [DispId(99)]
        void DecoderClearWhiteList();
        /// <summary>
        /// Each name accessor here takes a short index and returns a BSTR that becomes a managed
        /// string. Each has a count member beside it: 100/101, 102/103, 93/94, 78/79 and 114/113.
        /// </summary>
        [DispId(100)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string GetCurGraphFilterName(short iIndex);
        [DispId(101)]
        short GetCurGraphFiltersCount();
        [DispId(102)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string GetThirdPartyDecoderName(short iIndex);
        [DispId(103)]
        short GetThirdPartyDecoderCount();
        [DispId(104)]
        void UnloadFile();
        /// <summary>
        /// Members 105 to 112 form the streaming group. Progress and errors for it come back
        /// through the OnStreaming events on _DMoviePlayerEvents rather than through return values.
        /// </summary>
        [DispId(105)]
        bool StreamingLoadFromURL([MarshalAs(UnmanagedType.BStr)] string strURL);
        [DispId(106)]
        void StreamingPlay();
        [DispId(107)]
        void StreamingStop();
        [DispId(108)]
        void StreamingAutoPlayAfterBuffered(int iBufferSize);
        [DispId(109)]
        int StreamingGetDownloadedSize();
        [DispId(110)]
        int StreamingGetFileSize();
        [DispId(111)]
        void StreamingPause();
        [DispId(112)]
        void StreamingSetPos(double iPos);
        [DispId(113)]
        short ExternalPlayOutGetRendererCount();
        [DispId(114)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string ExternalPlayOutGetRendererName(short iIndex);
        [DispId(115)]
        bool FlashOverlayAdd([MarshalAs(UnmanagedType.BStr)] string strSWFFile, int iXPos, int iYPos, int iwidth, int iheight, double iStartTime, double iEndTime, short iAlpha, [ComAliasName("stdole.OLE_COLOR")] uint clrKeyColor);
        [DispId(116)]
        void FlashOverlayClearAll();
        [DispId(117)]
        void StepFramePro(bool bBackFrame);
        /// <summary>
        /// DispId -552 is the standard OLE DISPID_ABOUTBOX, which containers call to show the
        /// control's about dialog.
        /// </summary>
        [DispId(-552)]
        void AboutBox();
    }
    /// <summary>
    /// Event source interface. The control calls these members on a sink that the client supplies,
    /// matched by DispId. Ids 1 to 9 are the control's own events, while -600, -601, -605, -606 and
    /// -607 are the standard OLE stock ids for Click, DblClick, MouseDown, MouseMove and MouseUp.
    /// </summary>
    [TypeLibType(TypeLibTypeFlags.FDispatchable)]
    [Guid("18AA3404-79CB-4333-82CE-A9815E8115DB")]
    [ComImport]
    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface _DMoviePlayerEvents {
        [DispId(1)]
        void OnCompleted();
        [DispId(-601)]
        void DblClick();
        [DispId(-600)]
        void Click();
        /// <summary>
        /// The OLE_XPOS_PIXELS and OLE_YPOS_PIXELS aliases mark x and y as pixel coordinates
        /// carried as int. Button and Shift arrive as short values.
        /// </summary>
        [DispId(-606)]
        void MouseMove(short Button, short Shift, [ComAliasName("stdole.OLE_XPOS_PIXELS")] int x, [ComAliasName("stdole.OLE_YPOS_PIXELS")] int y);
        [DispId(-605)]
        void MouseDown(short Button, short Shift, [ComAliasName("stdole.OLE_XPOS_PIXELS")] int x, [ComAliasName("stdole.OLE_YPOS_PIXELS")] int y);
        [DispId(-607)]
        void MouseUp(short Button, short Shift, [ComAliasName("stdole.OLE_XPOS_PIXELS")] int x, [ComAliasName("stdole.OLE_YPOS_PIXELS")] int y);
        /// <summary>
        /// Reports the current position as a double together with a time string, both produced by
        /// the control.
        /// </summary>
        [DispId(2)]
        void OnPlaying(double iCurrent, [MarshalAs(UnmanagedType.BStr)] string strTime);
        [DispId(3)]
        void MouseEnter();
        [DispId(4)]
        void MouseLeave();
        [DispId(5)]
        void OnStreamingBuffered(double iDownloadPercent);
        /// <summary>
        /// Errors from the streaming members are reported here as text rather than as a failing
        /// call.
        /// </summary>
        [DispId(6)]
        void OnStreamingErrorMsg([MarshalAs(UnmanagedType.BStr)] string strMessage);
        [DispId(7)]
        void OnStreamingStatus(double iDownloadRate, double iAvailableData);
        [DispId(8)]
        void FullScreenKeyUp(short iChar, short iFlags);
        [DispId(9)]
        void FullScreenKeyDown(short iChar, short iFlags);
    }
    /// <summary>
    /// These delegates take no arguments, matching the Click and DblClick members, so they can
    /// serve as handlers for those two events. ComVisible(false) keeps them out of anything
    /// exported to COM.
    /// </summary>
    [ComVisible(false)]
    public delegate void _DMoviePlayerEvents_ClickEventHandler();
    [ComVisible(false)]
    public delegate void _DMoviePlayerEvents_DblClickEventHandler();
}
