/*
 * Declares, as one part of a partial SOAP client class, completion events for guest, migration,
 * template, tools, ticket and fault-tolerance operations. Each event has its own handler delegate
 * type, so subscribers attach to just the operation they want. Nothing here sets up state or a
 * call order; the events only hold lists of subscribers.
 */
namespace EvteTo.VimService {
    using System.Xml.Serialization;
    using System.Web.Services.Protocols;
    using System.Web.Services;


    public partial class VimService : System.Web.Services.Protocols.SoapHttpClientProtocol {
        
        /// <summary>
        /// Each declaration is a field-like event. The compiler backs it with a private delegate
        /// field that stays null until a handler is added, and code outside the class can only add
        /// or remove handlers, not invoke or clear them.
        /// </summary>
        public event StandbyGuestCompletedEventHandler StandbyGuestCompleted;
        
        public event AnswerVMCompletedEventHandler AnswerVMCompleted;
        
        public event CustomizeVM_TaskCompletedEventHandler CustomizeVM_TaskCompleted;
        
        public event CheckCustomizationSpecCompletedEventHandler CheckCustomizationSpecCompleted;
        
        /// <summary>
        /// Migration, relocation and cloning each have a separate event, so a handler added to one
        /// is not called through the others.
        /// </summary>
        public event MigrateVM_TaskCompletedEventHandler MigrateVM_TaskCompleted;
        
        public event RelocateVM_TaskCompletedEventHandler RelocateVM_TaskCompleted;
        
        public event CloneVM_TaskCompletedEventHandler CloneVM_TaskCompleted;
        
        public event ExportVmCompletedEventHandler ExportVmCompleted;
        
        public event MarkAsTemplateCompletedEventHandler MarkAsTemplateCompleted;
        
        public event MarkAsVirtualMachineCompletedEventHandler MarkAsVirtualMachineCompleted;
        
        public event UnregisterVMCompletedEventHandler UnregisterVMCompleted;
        
        public event ResetGuestInformationCompletedEventHandler ResetGuestInformationCompleted;
        
        public event MountToolsInstallerCompletedEventHandler MountToolsInstallerCompleted;
        
        public event UnmountToolsInstallerCompletedEventHandler UnmountToolsInstallerCompleted;
        
        public event UpgradeTools_TaskCompletedEventHandler UpgradeTools_TaskCompleted;
        
        public event AcquireMksTicketCompletedEventHandler AcquireMksTicketCompleted;
        
        public event AcquireTicketCompletedEventHandler AcquireTicketCompleted;
        
        public event SetScreenResolutionCompletedEventHandler SetScreenResolutionCompleted;
        
        public event DefragmentAllDisksCompletedEventHandler DefragmentAllDisksCompleted;
        
        /// <summary>
        /// The fault-tolerance events from here to the end follow the same pattern, and each needs
        /// its own subscription.
        /// </summary>
        public event CreateSecondaryVM_TaskCompletedEventHandler CreateSecondaryVM_TaskCompleted;
        
        public event TurnOffFaultToleranceForVM_TaskCompletedEventHandler TurnOffFaultToleranceForVM_TaskCompleted;
        
        public event MakePrimaryVM_TaskCompletedEventHandler MakePrimaryVM_TaskCompleted;
        
        public event TerminateFaultTolerantVM_TaskCompletedEventHandler TerminateFaultTolerantVM_TaskCompleted;
        
        public event DisableSecondaryVM_TaskCompletedEventHandler DisableSecondaryVM_TaskCompleted;
    }
}
