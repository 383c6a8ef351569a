/*
 * An interop interface that joins _DiagDevDiagSpy with an event interface declaring Done and
 * UpdateSpy; its CoClass attribute makes new create DiagDevDiagSpyClass.
 */
namespace DiagDevDiagXML
{
    using System.Runtime.InteropServices;

    [ComImport, Guid("0F5A1A88-5685-11D5-8242-00A0246F415C"), CoClass(typeof(DiagDevDiagSpyClass))]
    public interface DiagDevDiagSpy : _DiagDevDiagSpy, __DiagDevDiagSpy_Event
    {
    }

    [ComVisible(false), TypeLibType(TypeLibTypeFlags.FHidden)]
    public interface __DiagDevDiagSpy_Event
    {
        event __DiagDevDiagSpy_DoneEventHandler Done;
        event __DiagDevDiagSpy_UpdateSpyEventHandler UpdateSpy;
    }
}
