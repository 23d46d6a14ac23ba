namespace VBIDE
{
    using System.Runtime.InteropServices;

    /// <summary>
    /// Coclass interfaces of the classes in this library: each joins the class's default interface
    /// and its event interface. The interface ids of these default interfaces are not in the tree,
    /// so they are plain managed declarations (without ComImport, CoClass cannot name the class),
    /// and they hold only what is called through them, which is nothing yet.
    /// </summary>
    public interface Members : _Members
    {
    }

    public interface _Members
    {
    }

    public interface Properties : _Properties
    {
    }

    public interface _Properties
    {
    }

    public interface MenuLine : _MenuLine, MenuLineEvents_Event
    {
    }

    public interface _MenuLine
    {
    }

    public interface ProjectTemplate : _ProjectTemplate, ProjectTemplateEvents_Event
    {
    }

    public interface _ProjectTemplate
    {
    }

    public interface References : _References, _dispReferences_Events_Event
    {
    }

    public interface _References
    {
    }

    public interface SelectedVBControls : _SelectedControls, _dispSelectedVBControlsEvents_Event
    {
    }

    public interface _SelectedControls
    {
    }

    public interface VBComponent : _VBComponent
    {
    }

    public interface _VBComponent
    {
    }

    /// <summary>
    /// Event views of the source interfaces named by ComSourceInterfaces. This library has no event
    /// providers, so no events are declared on them.
    /// </summary>
    [ComVisible(false)]
    public interface MenuLineEvents_Event
    {
    }

    [ComVisible(false)]
    public interface ProjectTemplateEvents_Event
    {
    }

    [ComVisible(false)]
    public interface _dispReferences_Events_Event
    {
    }

    [ComVisible(false)]
    public interface _dispSelectedVBControlsEvents_Event
    {
    }

    /// <summary>
    /// Objects of the host that the interfaces above hand out or take.
    /// </summary>
    public interface Application
    {
    }

    public interface VBE
    {
    }

    public interface VBProject
    {
    }

    public interface Component
    {
    }

    public interface VBControl
    {
    }

    public interface Window
    {
    }

    public interface FormTemplate
    {
    }

    public interface ControlTemplate
    {
    }

    /// <summary>
    /// Enumerations that members and events pass as 32-bit values; no member is named in the tree.
    /// </summary>
    public enum vbext_FileType
    {
    }

    public enum vbext_MemberType
    {
    }

    public enum vbext_RefKind
    {
    }

    public enum vbext_Scope
    {
    }
}
