namespace BCSLib
{
    using System.Runtime.InteropServices;

    // Coclass interfaces: "new X()" creates XClass through COM. Each takes the GUID of its default
    // interface; BCSCommunication also carries the events of its default source interface.

    [ComImport, Guid("47F810E1-2902-11D4-A81E-444553540000"), CoClass(typeof(BCSCommunicationClass))]
    public interface BCSCommunication : IBCSCommunication, _ICBCSCommunicationEvents_Event
    {
    }

    [ComImport, Guid("CFD273C3-785A-48DA-87C7-80A806A8E73C"), CoClass(typeof(BCSCommunication2Class))]
    public interface BCSCommunication2 : IBCSCommunication2
    {
    }

    [ComImport, Guid("4E82AF15-8945-4866-B138-FCADC3BCB653"), CoClass(typeof(BCSCommunication3Class))]
    public interface BCSCommunication3 : IBCSCommunication3
    {
    }

    [ComImport, Guid("47F810E3-2902-11D4-A81E-444553540000"), CoClass(typeof(BCSConfigClass))]
    public interface BCSConfig : IBCSConfig
    {
    }

    [ComImport, Guid("47F810E5-2902-11D4-A81E-444553540000"), CoClass(typeof(BCSDiagClass))]
    public interface BCSDiag : IBCSDiag
    {
    }

    [ComImport, Guid("7FF3CDC2-5364-11D5-AA53-0000E23CC613"), CoClass(typeof(BCSBcfClass))]
    public interface BCSBcf : IBCSBcf
    {
    }
}
