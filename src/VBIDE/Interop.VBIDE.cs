/*
 * Declares managed views of COM types so .NET code can call COM objects. The interfaces and
 * classes are marked ComImport and carry no managed bodies, so every extern method and property
 * accessor is forwarded by the runtime to the underlying COM object. Dispatch identifiers tie each
 * member to its slot in the COM type: identifier 0 is the default member, and -4 is the enumerator
 * that lets foreach walk the collections. The two event interfaces are linked to .NET events
 * through ComSourceInterfaces, and the delegate types describe the handlers for those events.
 */
namespace VBIDE
{
    using System.Reflection;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;


    /// <summary>
    /// Describes one member as a dual interface. The first properties are read-only, while those
    /// from Description onward also have setters, and each write uses the same DispId as its read.
    /// </summary>
    [ComImport()]
    [Guid("0002E182-0000-0000-C000-000000000046")]
    [TypeLibType(TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    [DefaultMember("Collection")]
    public interface Member
    {
        /// <summary>
        /// DispId 0 makes Collection the default value of a Member, matching the DefaultMember
        /// attribute above. Late-bound callers that read the object without naming a member get
        /// this property.
        /// </summary>
        [DispId(0)]
        Members Collection { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(0)] [return: MarshalAs(UnmanagedType.Interface)] get; }
        [DispId(1)]
        VBE VBE { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(1)] [return: MarshalAs(UnmanagedType.Interface)] get; }
        [DispId(2)]
        string Name { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(2)] [return: MarshalAs(UnmanagedType.BStr)] get; }
        [DispId(3)]
        vbext_MemberType Type { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(3)] get; }
        [DispId(4)]
        vbext_Scope Scope { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(4)] get; }
        [DispId(5)]
        bool Static { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(5)] get; }
        [DispId(6)]
        int CodeLocation { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(6)] get; }
        /// <summary>
        /// BStr marshaling converts the .NET string to a COM BSTR on read, and the setter takes a
        /// string for the same slot.
        /// </summary>
        [DispId(7)]
        string Description { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(7)] [return: MarshalAs(UnmanagedType.BStr)] get; [MethodImpl(MethodImplOptions.InternalCall)] [DispId(7)] set; }
        [DispId(8)]
        int HelpContextID { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(8)] get; [MethodImpl(MethodImplOptions.InternalCall)] [DispId(8)] set; }
        [DispId(9)]
        bool Hidden { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(9)] get; [MethodImpl(MethodImplOptions.InternalCall)] [DispId(9)] set; }
        [DispId(10)]
        bool Browsable { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(10)] get; [MethodImpl(MethodImplOptions.InternalCall)] [DispId(10)] set; }
        [DispId(11)]
        bool UIDefault { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(11)] get; [MethodImpl(MethodImplOptions.InternalCall)] [DispId(11)] set; }
        [DispId(12)]
        int StandardMethod { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(12)] get; [MethodImpl(MethodImplOptions.InternalCall)] [DispId(12)] set; }
        [DispId(13)]
        bool Bindable { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(13)] get; [MethodImpl(MethodImplOptions.InternalCall)] [DispId(13)] set; }
        [DispId(14)]
        bool DefaultBind { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(14)] get; [MethodImpl(MethodImplOptions.InternalCall)] [DispId(14)] set; }
        [DispId(15)]
        bool DisplayBind { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(15)] get; [MethodImpl(MethodImplOptions.InternalCall)] [DispId(15)] set; }
        [DispId(16)]
        bool RequestEdit { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(16)] get; [MethodImpl(MethodImplOptions.InternalCall)] [DispId(16)] set; }
        [DispId(17)]
        string Category { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(17)] [return: MarshalAs(UnmanagedType.BStr)] get; [MethodImpl(MethodImplOptions.InternalCall)] [DispId(17)] set; }
        [DispId(18)]
        string PropertyPage { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(18)] [return: MarshalAs(UnmanagedType.BStr)] get; [MethodImpl(MethodImplOptions.InternalCall)] [DispId(18)] set; }
    }
    
    
    /// <summary>
    /// ClassInterface None stops the runtime from generating a class interface, so the class
    /// exposes only what its listed interfaces and its own extern members declare.
    /// </summary>
    [ComImport()]
    [Guid("0002E181-0000-0000-C000-000000000046")]
    [TypeLibType(TypeLibTypeFlags.FCanCreate)]
    [ClassInterface(ClassInterfaceType.None)]
    [DefaultMember("Item")]
    public class MembersClass : _Members, Members, System.Collections.IEnumerable
    {
        /// <summary>
        /// The argument is marshaled as a VARIANT, so any value can be passed and the COM object
        /// decides how to resolve it. DispId 0 also makes Item the default member named by
        /// DefaultMember.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern Member Item([In()] [MarshalAs(UnmanagedType.Struct)] object var);
        /// <summary>
        /// DispId -4 is the standard enumerator slot. The custom marshaler wraps the COM enumerator
        /// returned there in an IEnumerator, which lets foreach run over the collection.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(-4)]
        [return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType="System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, Cus" +
            "tomMarshalers, Version=1.0.5000.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50" +
            "a3a")]
        public virtual extern System.Collections.IEnumerator GetEnumerator();
    }
    
    /// <summary>
    /// Follows the same pattern as MembersClass for a collection of Property objects: Item and the
    /// enumerator are forwarded to COM.
    /// </summary>
    [ComImport()]
    [Guid("0002E18A-0000-0000-C000-000000000046")]
    [TypeLibType(TypeLibTypeFlags.FCanCreate)]
    [ClassInterface(ClassInterfaceType.None)]
    [DefaultMember("Item")]
    public class PropertiesClass : _Properties, Properties, System.Collections.IEnumerable
    {
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern Property Item([In()] [MarshalAs(UnmanagedType.Struct)] object Index);
        /// <summary>
        /// FRestricted hides the enumerator from type-library browsers and macro languages, but
        /// .NET callers still reach it through IEnumerable.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [TypeLibFunc(TypeLibFuncFlags.FRestricted)]
        [DispId(-4)]
        [return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType="System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, Cus" +
            "tomMarshalers, Version=1.0.5000.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50" +
            "a3a")]
        public virtual extern System.Collections.IEnumerator GetEnumerator();
    }
    
    /// <summary>
    /// A dual, hidden, dispatchable collection interface whose contents are changed with Add,
    /// AddMenu and Remove. Its Item and enumerator use the same dispatch slots as the collection
    /// classes.
    /// </summary>
    [ComImport()]
    [Guid("EF404E12-EDA6-101A-8DAF-00DD010F7EBB")]
    [TypeLibType(TypeLibTypeFlags.FDual | TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDispatchable)]
    [DefaultMember("Item")]
    public interface MenuItems : System.Collections.IEnumerable
    {
        /// <summary>
        /// Unlike the collection classes, Item here takes its index as a BSTR string rather than a
        /// VARIANT. It returns a plain IDispatch object that callers must cast.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        object Item([In()] [MarshalAs(UnmanagedType.BStr)] string Index);
        
        [DispId(1)]
        Application Application { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(1)] [return: MarshalAs(UnmanagedType.Interface)] get; }
        [DispId(2)]
        object Parent { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(2)] [return: MarshalAs(UnmanagedType.IDispatch)] get; }
        /// <summary>
        /// The new modifier hides IEnumerable.GetEnumerator with this COM-marshaled version, so a
        /// call through MenuItems goes to DispId -4.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(-4)]
        [TypeLibFunc(TypeLibFuncFlags.FRestricted)]
        [return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType="System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, Cus" +
            "tomMarshalers, Version=1.0.5000.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50" +
            "a3a")]
        new System.Collections.IEnumerator GetEnumerator();
        
        [DispId(10)]
        int Count { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(10)] get; }
        
        /// <summary>
        /// Add and AddMenu both take their caption as a BSTR. They return the COM object typed as
        /// MenuLine or SubMenu respectively.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(100)]
        [return: MarshalAs(UnmanagedType.Interface)]
        MenuLine Add([In()] [MarshalAs(UnmanagedType.BStr)] string bstrCaption);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(101)]
        [return: MarshalAs(UnmanagedType.Interface)]
        SubMenu AddMenu([In()] [MarshalAs(UnmanagedType.BStr)] string bstrCaption);
        /// <summary>
        /// The item is passed as an IDispatch pointer, such as one obtained from Item, Add or
        /// AddMenu. The int result is whatever the COM object returns.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(102)]
        int Remove([In()] [MarshalAs(UnmanagedType.IDispatch)] object MenuItem);
    }
    
    /// <summary>
    /// A dispatch-only source interface: the COM object raises AfterClick by invoking DispId 1 on a
    /// connected sink, and the runtime maps that call onto the matching .NET event.
    /// </summary>
    [ComImport()]
    [Guid("EF404E1A-EDA6-101A-8DAF-00DD010F7EBB")]
    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDispatchable)]
    public interface MenuLineEvents
    {   
        /// <summary>
        /// PreserveSig keeps the signature exactly as declared, so no HRESULT is turned into an
        /// exception for this call.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(1)]
        void AfterClick();
    }
    
    /// <summary>
    /// Handler type for the AfterClick event. ComVisible false keeps it out of anything exported to
    /// COM.
    /// </summary>
    [ComVisible(false)]
    public delegate void MenuLineEvents_AfterClickEventHandler();
    
    /// <summary>
    /// ComSourceInterfaces names MenuLineEvents as the event source. The runtime reads this
    /// null-separated list, which ends in a double null, to build the sink that raises .NET events.
    /// </summary>
    [ComImport()]
    [Guid("EF404E1B-EDA6-101A-8DAF-00DD010F7EBB")]
    [TypeLibType(TypeLibTypeFlags.FCanCreate | TypeLibTypeFlags.FHidden)]
    [ClassInterface(ClassInterfaceType.None)]
    [DefaultMember("Caption")]
    [ComSourceInterfaces("VBIDE.MenuLineEvents\0\0")]
    public class MenuLineClass : _MenuLine, MenuLine, MenuLineEvents_Event
    {
        /// <summary>
        /// The sink is passed as an IDispatch pointer, so a managed object given here reaches COM
        /// through its dispatch interface. The int result comes from the COM object, and
        /// DisconnectEvents takes an int connection value.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(104)]
        public virtual extern int ConnectEvents([In()] [MarshalAs(UnmanagedType.IDispatch)] object pdspSink);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(105)]
        public virtual extern void DisconnectEvents([In()] int hConnection);
    }
    
    /// <summary>
    /// A second dispatch-only event interface with four parameterless events on DispIds 1 to 4,
    /// each with its own handler delegate below.
    /// </summary>
    [ComImport()]
    [Guid("31DE1170-1602-11CE-BFDC-08002B2B8CDA")]
    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDispatchable)]
    public interface ProjectTemplateEvents
    {   
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(1)]
        void CheckIn();
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(2)]
        void CheckOut();
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(3)]
        void Fetch();
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(4)]
        void UncheckOut();
    }
    
    /// <summary>
    /// There is one delegate per event in ProjectTemplateEvents, and each is parameterless to match
    /// its event method.
    /// </summary>
    [ComVisible(false)]
    public delegate void ProjectTemplateEvents_CheckInEventHandler();
    
    [ComVisible(false)]
    public delegate void ProjectTemplateEvents_CheckOutEventHandler();
    
    [ComVisible(false)]
    public delegate void ProjectTemplateEvents_FetchEventHandler();
    
    [ComVisible(false)]
    public delegate void ProjectTemplateEvents_UncheckOutEventHandler();
    
    /// <summary>
    /// DefaultMember names ActiveForm as the default member. Events come from ProjectTemplateEvents
    /// through the same null-terminated source list used by MenuLineClass.
    /// </summary>
    [ComImport()]
    [Guid("32CDF9E0-1602-11CE-BFDC-08002B2B8CDA")]
    [TypeLibType(TypeLibTypeFlags.FCanCreate | TypeLibTypeFlags.FHidden)]
    [ClassInterface(ClassInterfaceType.None)]
    [DefaultMember("ActiveForm")]
    [ComSourceInterfaces("VBIDE.ProjectTemplateEvents\0\0")]
    public class ProjectTemplateClass : _ProjectTemplate, ProjectTemplate, ProjectTemplateEvents_Event
    {
        /// <summary>
        /// The file name goes in as a BSTR, and a BSTR comes back from the COM object as a .NET
        /// string.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(101)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string AddFile([In()] [MarshalAs(UnmanagedType.BStr)] string FileName);
        /// <summary>
        /// The Save flag uses the default COM rule for bool parameters and is marshaled as a
        /// VARIANT_BOOL.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(102)]
        public virtual extern bool RemoveComponent([In()] [MarshalAs(UnmanagedType.Interface)] Component Comp, [In()] bool Save);
        /// <summary>
        /// All four arguments are optional VARIANTs. A caller that leaves one out passes
        /// System.Reflection.Missing.Value, which reaches COM as a missing argument.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(103)]
        public virtual extern void AddReference(
            [In(), Optional()] [MarshalAs(UnmanagedType.Struct)] object Guid, 
            [In(), Optional()] [MarshalAs(UnmanagedType.Struct)] object VerMajor, 
            [In(), Optional()] [MarshalAs(UnmanagedType.Struct)] object VerMinor, 
            [In(), Optional()] [MarshalAs(UnmanagedType.Struct)] object FileName);
        /// <summary>
        /// The version numbers are 16-bit shorts, so values above 32767 do not fit. Only FileName
        /// is optional.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(104)]
        public virtual extern void AddToolboxTypelib([In()] [MarshalAs(UnmanagedType.BStr)] string Guid, [In()] short MajorVersion, [In()] short MinorVersion, 
                                              [In(), Optional()] [MarshalAs(UnmanagedType.Struct)] object FileName);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(105)]
        public virtual extern void AddToolboxProgID([In()] [MarshalAs(UnmanagedType.BStr)] string ProgId, 
                                             [In(), Optional()] [MarshalAs(UnmanagedType.Struct)] object FileName);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(106)]
        public virtual extern void AddToolboxVBX([In()] [MarshalAs(UnmanagedType.BStr)] string FileName);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(107)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern FormTemplate AddFormTemplate();
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(108)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern FormTemplate AddMDIFormTemplate();
        /// <summary>
        /// WriteProperty and ReadProperty address a value by a Section and Key pair, and all
        /// strings are marshaled as BSTRs.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(111)]
        public virtual extern void WriteProperty([In()] [MarshalAs(UnmanagedType.BStr)] string Section, [In()] [MarshalAs(UnmanagedType.BStr)] string Key, 
                                          [In()] [MarshalAs(UnmanagedType.BStr)] string Value);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(112)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string ReadProperty([In()] [MarshalAs(UnmanagedType.BStr)] string Section, [In()] [MarshalAs(UnmanagedType.BStr)] string Key);
        /// <summary>
        /// Like MenuLineClass.ConnectEvents, this passes the sink as an IDispatch pointer and
        /// returns the int the COM object gives back.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(113)]
        public virtual extern int ConnectEvents([In(), MarshalAs(UnmanagedType.IDispatch)] object pdspSink);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(114)]
        public virtual extern void DisconnectEvents([In()] int hConnection);
    }
}
