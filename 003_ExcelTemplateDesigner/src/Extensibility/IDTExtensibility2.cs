/*
 * Declares the COM interfaces, enums and delegates the add-in uses to talk to its Office host: the
 * add-in lifecycle callbacks, the custom task pane factory handshake, the add-in object itself and
 * a small part of Excel's object model. None of these types has a body. The runtime forwards each
 * call to the host's COM object. It matches interfaces by Guid and, on dispatch-only interfaces,
 * members by DispId, so both values must equal the host's. The host sets the order of calls,
 * starting with OnConnection; it may then pass a task pane factory through
 * ICustomTaskPaneConsumer.
 */
using System;
using System.Collections;
using System.Reflection;
using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;


namespace Extensibility
{
	/// <summary>
	/// The add-in implements this interface and the host calls it. The Guid is how the host
	/// recognises the interface, so changing it breaks the match.
	/// </summary>
	[Guid("b65ad801-abaf-11d0-bb8b-00a0c90f2744")]
	[ComImport]
	public interface IDTExtensibility2
	{
   
		/// <summary>
		/// Called when the host loads the add-in. Application is the host's root object and
		/// AddInInst is this add-in's COMAddIn, both passed as IDispatch. ConnectMode says whether
		/// loading happened at startup, after startup or for another reason listed in
		/// ext_ConnectMode.
		/// </summary>
		[DispId(1)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		void OnConnection([In, MarshalAs(UnmanagedType.IDispatch)] object Application, 
		                  [In] ext_ConnectMode ConnectMode, 
		                  [In, MarshalAs(UnmanagedType.IDispatch)] object AddInInst,
                          [In]
		                  ref Array custom);
        
		/// <summary>
		/// Called when the add-in is unloaded. RemoveMode tells host shutdown apart from a user
		/// closing the add-in, so cleanup can differ between the two.
		/// </summary>
		[DispId(2)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		void OnDisconnection([In] ext_DisconnectMode RemoveMode, [In] ref Array custom);
        
		/// <summary>
		/// Called when the set of loaded add-ins changes. In every one of these callbacks, custom
		/// carries host-specific data.
		/// </summary>
		[DispId(3)]
		[MethodImpl(MethodImplOptions.InternalCall)]
        void OnAddInsUpdate([In] ref Array custom);

		/// <summary>
		/// Called once the host has finished starting up, after OnConnection for add-ins that load
		/// at startup.
		/// </summary>
		[DispId(4)]
		[MethodImpl(MethodImplOptions.InternalCall)]
        void OnStartupComplete([In] ref Array custom);
        
        /// <summary>
        /// Called before the host shuts down, ahead of OnDisconnection.
        /// </summary>
        [DispId(5)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void OnBeginShutdown([In] ref Array custom);
	}
	
	/// <summary>
	/// These values cross COM as integers, so each number must stay exactly as declared.
	/// </summary>
	[Guid("289e9af1-4973-11d1-ae81-00a0c90f26f4")]
	public enum ext_ConnectMode
	{
		ext_cm_AfterStartup = 0,
		ext_cm_Startup = 1,
		ext_cm_External = 2,
		ext_cm_CommandLine = 3,
		ext_cm_Solution = 4,
		ext_cm_UISetup = 5    
	}

	/// <summary>
	/// Also crosses COM as plain integers; the numbers must match the host's.
	/// </summary>
	[Guid("289e9af2-4973-11d1-ae81-00a0c90f26f4")]
	public enum ext_DisconnectMode
	{
		ext_dm_HostShutdown = 0,
		ext_dm_UserClosed = 1,
		ext_dm_UISetupComplete = 2,
		ext_dm_SolutionClosed = 3
	}
}

namespace Microsoft.Office.Core
{
    using System;
    /// <summary>
    /// The host hands this factory to the add-in. CreateCTP builds a task pane around the ActiveX
    /// control registered under CTPAxID, gives it the title CTPTitle, and places it in
    /// CTPParentWindow, or in the default window when that argument is omitted.
    /// </summary>
    [System.Runtime.InteropServices.ComImportAttribute()]
    [System.Runtime.InteropServices.GuidAttribute("000C033D-0000-0000-C000-000000000046")]
    public interface ICTPFactory
    {
        [System.Runtime.InteropServices.DispIdAttribute(1)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Interface)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        Microsoft.Office.Core.CustomTaskPane CreateCTP([System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] string CTPAxID, [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] string CTPTitle, [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OptionalAttribute()] [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Struct)] object CTPParentWindow);
    }
    /// <summary>
    /// Implemented by an add-in that wants task panes. The host calls CTPFactoryAvailable with the
    /// factory, and CreateCTP cannot be used before that call.
    /// </summary>
    [System.Runtime.InteropServices.ComImportAttribute()]
    [System.Runtime.InteropServices.GuidAttribute("000C033E-0000-0000-C000-000000000046")]
    public interface ICustomTaskPaneConsumer
    {
        [System.Runtime.InteropServices.DispIdAttribute(1)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void CTPFactoryAvailable([System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Interface)] Microsoft.Office.Core.ICTPFactory CTPFactoryInst);
    }
    /// <summary>
    /// Only the members used here are declared, so the calls go through IDispatch: DispIds pick
    /// the members, and each must match the host.
    /// </summary>
    [System.Runtime.InteropServices.ComImportAttribute()]
    [System.Runtime.InteropServices.GuidAttribute("000C033A-0000-0000-C000-000000000046")]
    [System.Runtime.InteropServices.InterfaceTypeAttribute(System.Runtime.InteropServices.ComInterfaceType.InterfaceIsIDispatch)]
    [System.Reflection.DefaultMemberAttribute("Description")]
    public interface COMAddIn : _IMsoDispObj
    {
        /// <summary>
        /// DispId 0 makes Description the default member, in line with the DefaultMember attribute
        /// on the interface.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(0)]
        string Description { [System.Runtime.InteropServices.DispIdAttribute(0)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)]
        get; [System.Runtime.InteropServices.DispIdAttribute(0)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [param: System.Runtime.InteropServices.InAttribute()]
        [param: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)]
        set; }
    
        /// <summary>
        /// Object lets the add-in publish an IDispatch object that other code can reach through
        /// this COMAddIn.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(7)]
        object Object { [System.Runtime.InteropServices.DispIdAttribute(7)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.IDispatch)]
        get; [System.Runtime.InteropServices.DispIdAttribute(7)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [param: System.Runtime.InteropServices.InAttribute()]
        [param: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.IDispatch)]
        set; }

        /// <summary>
        /// Setting Connect loads (true) or unloads (false) the add-in in the host.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(6)]
        bool Connect { [System.Runtime.InteropServices.DispIdAttribute(6)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        get; [System.Runtime.InteropServices.DispIdAttribute(6)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [param: System.Runtime.InteropServices.InAttribute()]
        set; }
    }
        
    /// <summary>
    /// Dock positions are exchanged as int values, so these numbers must match the host's.
    /// </summary>
    public enum MsoCTPDockPosition : int
    {
        msoCTPDockPositionLeft = 0,
        msoCTPDockPositionTop = 1,
        msoCTPDockPositionRight = 2,
        msoCTPDockPositionBottom = 3,
        msoCTPDockPositionFloating = 4,
    }
}

namespace Microsoft.Office.Interop.Excel
{

    /// <summary>
    /// A handler can set Cancel to true to stop the save. SaveAsUI is true when the Save As dialog
    /// is going to be shown.
    /// </summary>
    public delegate void AppEvents_WorkbookBeforeSaveEventHandler([In, MarshalAs( UnmanagedType.Interface)] Workbook Wb, [In] bool SaveAsUI, [In, Out] ref bool Cancel);
    /// <summary>
    /// A handler that sets Cancel to true keeps the workbook open.
    /// </summary>
    public delegate void AppEvents_WorkbookBeforeCloseEventHandler([In, MarshalAs( UnmanagedType.Interface)] Workbook Wb, [In, Out] ref bool Cancel);



    /// <summary>
    /// (short)2 is ComInterfaceType.InterfaceIsIDispatch, so calls go by DispId, the same way as on
    /// COMAddIn. Only LineStyle is declared.
    /// </summary>
    [Guid("00020855-0000-0000-C000-000000000046")]
    [DefaultMember("_Default")]
    [InterfaceType((short)2)]
    [ComImport]
    public interface Borders : IEnumerable
    {
        [DispId(119)]
        object LineStyle
        {
            // LineStyle is a VARIANT marshaled as object, so any value type the host uses can pass
            // in either direction.
            [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
            [DispId(119)]
            [return: MarshalAs( UnmanagedType.Struct)]
            get;
            [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
            [DispId(119)]
            [param: In, MarshalAs( UnmanagedType.Struct)]
            set;
        }
    }

    /// <summary>
    /// Dispatch-only view of a single defined name in a workbook.
    /// </summary>
    [Guid("000208B9-0000-0000-C000-000000000046")]
    [DefaultMember("_Default")]
    [InterfaceType((short)2)]
    [ComImport]
    public interface Name
    {
        /// <summary>
        /// DispId 0 makes this the value read when the Name object itself is used as a value.
        /// </summary>
        [DispId(0)]
        string _Default
        {
            [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
            [DispId(0)]
            [return: MarshalAs( UnmanagedType.BStr)]
            get;
        }
        /// <summary>
        /// The cell range that the defined name points to.
        /// </summary>
        [DispId(1160)]
        Range RefersToRange
        {
            [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
            [DispId(1160)]
            [return: MarshalAs( UnmanagedType.Interface)]
            get;
        }
        /// <summary>
        /// The text of the name; assigning it renames the defined name.
        /// </summary>
        [DispId(110)]
        string Name
        {
            [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
            [DispId(110)]
            [return: MarshalAs( UnmanagedType.BStr)]
            get;
            [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
            [DispId(110)]
            [param: In, MarshalAs( UnmanagedType.BStr)]
            set;
        }
    }

    /// <summary>
    /// A workbook's collection of defined names, which C# code can enumerate.
    /// </summary>
    [InterfaceType((short)2)]
    [Guid("000208B8-0000-0000-C000-000000000046")]
    [DefaultMember("_Default")]
    [ComImport]
    public interface Names : IEnumerable
    {
        /// <summary>
        /// DispId -4 is the standard COM enumerator member. The custom marshaler wraps the host's
        /// IEnumVARIANT as an IEnumerator so that foreach works.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(-4)]
        [return: MarshalAs( UnmanagedType.CustomMarshaler, MarshalType="System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
        new IEnumerator GetEnumerator();
        [DispId(118)]
        int Count
        {
            [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
            [DispId(118)]
            get;
        }
        /// <summary>
        /// Creates a defined name. Every parameter is Optional, so any argument left out is sent as
        /// missing and the host decides how to treat it.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(181)]
        [return: MarshalAs( UnmanagedType.Interface)]
        Name Add([Optional, In, MarshalAs( UnmanagedType.Struct)] object Name
            , [Optional, In, MarshalAs( UnmanagedType.Struct)] object RefersTo
            , [Optional, In, MarshalAs( UnmanagedType.Struct)] object Visible
            , [Optional, In, MarshalAs( UnmanagedType.Struct)] object MacroType
            , [Optional, In, MarshalAs( UnmanagedType.Struct)] object ShortcutKey
            , [Optional, In, MarshalAs( UnmanagedType.Struct)] object Category
            , [Optional, In, MarshalAs( UnmanagedType.Struct)] object NameLocal
            , [Optional, In, MarshalAs( UnmanagedType.Struct)] object RefersToLocal
            , [Optional, In, MarshalAs( UnmanagedType.Struct)] object CategoryLocal
            , [Optional, In, MarshalAs( UnmanagedType.Struct)] object RefersToR1C1
            , [Optional, In, MarshalAs( UnmanagedType.Struct)] object RefersToR1C1Local);
        /// <summary>
        /// _Default (DispId 0) and Item (DispId 170) both look up a single Name, by Index,
        /// IndexLocal or RefersTo.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0)]
        [return: MarshalAs( UnmanagedType.Interface)]
        Name _Default([Optional, In, MarshalAs( UnmanagedType.Struct)] object Index
            , [Optional, In, MarshalAs( UnmanagedType.Struct)] object IndexLocal
            , [Optional, In, MarshalAs( UnmanagedType.Struct)] object RefersTo);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(170)]
        [return: MarshalAs( UnmanagedType.Interface)]
        Name Item([Optional, In, MarshalAs( UnmanagedType.Struct)] object Index
            , [Optional, In, MarshalAs( UnmanagedType.Struct)] object IndexLocal
            , [Optional, In, MarshalAs( UnmanagedType.Struct)] object RefersTo);
        }
}
