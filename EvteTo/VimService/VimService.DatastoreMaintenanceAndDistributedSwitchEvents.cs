/*
 * Exposes one public event per remote operation of this SOAP client class, each written with
 * explicit add and remove accessors instead of a field-like event. Each accessor pair reads and
 * writes a single delegate field of the partial class whose name matches the event with a
 * lowercase first letter, so subscribing and unsubscribing only change what that field holds.
 * Nothing here raises the events; whatever code invokes a field decides when its handlers run and
 * with what arguments. The pairs share no state with each other, and no call order is needed
 * between them.
 */
namespace EvteTo.VimService {
    using System.Web.Services;
    using System.Web.Services.Protocols;
    using System.Xml.Serialization;
    
    
    public partial class VimService : System.Web.Services.Protocols.SoapHttpClientProtocol {
        
        /// <remarks/>
        public event QueryConnectionInfoCompletedEventHandler QueryConnectionInfoCompleted {
            // += appends the new handler to the end of the field's invocation list, so handlers
            // run in the order they were attached; adding null leaves the field as it was.
            add { queryConnectionInfoCompleted += value; }
            // -= removes the last occurrence of a matching handler; if that handler was never
            // attached, the field is left unchanged and no exception is thrown.
            remove { queryConnectionInfoCompleted -= value; }
        }
        
        /// <remarks/>
        public event PowerOnMultiVM_TaskCompletedEventHandler PowerOnMultiVM_TaskCompleted {
            // This pair and the ones below repeat the pattern with a separate field per event, named
            // after it, so a handler attached to one completion never fires for another.
            add { powerOnMultiVM_TaskCompleted += value; }
            remove { powerOnMultiVM_TaskCompleted -= value; }
        }
        
        /// <remarks/>
        public event RefreshDatastoreCompletedEventHandler RefreshDatastoreCompleted {
            // Attaching the same handler twice puts it in the list twice, so it would run twice
            // each time the field is invoked.
            add { refreshDatastoreCompleted += value; }
            // For example, attach h twice and then detach h once, and one copy of h remains; a
            // second detach empties the list and sets the field to null.
            remove { refreshDatastoreCompleted -= value; }
        }
        
        /// <remarks/>
        public event RefreshDatastoreStorageInfoCompletedEventHandler RefreshDatastoreStorageInfoCompleted {
            add { refreshDatastoreStorageInfoCompleted += value; }
            remove { refreshDatastoreStorageInfoCompleted -= value; }
        }
        
        /// <remarks/>
        public event UpdateVirtualMachineFiles_TaskCompletedEventHandler UpdateVirtualMachineFiles_TaskCompleted {
            add { updateVirtualMachineFiles_TaskCompleted += value; }
            remove { updateVirtualMachineFiles_TaskCompleted -= value; }
        }
        
        /// <remarks/>
        public event RenameDatastoreCompletedEventHandler RenameDatastoreCompleted {
            add { renameDatastoreCompleted += value; }
            // Because removing the last handler leaves the field null, the field is null whenever
            // no handler is attached, and any invocation of it has to allow for that.
            remove { renameDatastoreCompleted -= value; }
        }
        
        /// <remarks/>
        public event DestroyDatastoreCompletedEventHandler DestroyDatastoreCompleted {
            add { destroyDatastoreCompleted += value; }
            remove { destroyDatastoreCompleted -= value; }
        }
        
        /// <remarks/>
        public event DatastoreEnterMaintenanceModeCompletedEventHandler DatastoreEnterMaintenanceModeCompleted {
            // Each event has a field named after it; a new event needs its own
            // field and both accessors pointing at that same field, or handlers would be lost or
            // cross-wired.
            add { datastoreEnterMaintenanceModeCompleted += value; }
            remove { datastoreEnterMaintenanceModeCompleted -= value; }
        }
        
        /// <remarks/>
        public event DatastoreExitMaintenanceMode_TaskCompletedEventHandler DatastoreExitMaintenanceMode_TaskCompleted {
            // The _Task suffix is part of the event name as it stands; the accessors use its
            // own field, not the enter event's, even though both concern maintenance mode.
            add { datastoreExitMaintenanceMode_TaskCompleted += value; }
            remove { datastoreExitMaintenanceMode_TaskCompleted -= value; }
        }
        
        /// <remarks/>
        public event QueryDescriptionsCompletedEventHandler QueryDescriptionsCompleted {
            add { queryDescriptionsCompleted += value; }
            remove { queryDescriptionsCompleted -= value; }
        }
        
        /// <remarks/>
        public event BrowseDiagnosticLogCompletedEventHandler BrowseDiagnosticLogCompleted {
            add { browseDiagnosticLogCompleted += value; }
            remove { browseDiagnosticLogCompleted -= value; }
        }
        
        /// <remarks/>
        public event GenerateLogBundles_TaskCompletedEventHandler GenerateLogBundles_TaskCompleted {
            add { generateLogBundles_TaskCompleted += value; }
            remove { generateLogBundles_TaskCompleted -= value; }
        }
        
        /// <remarks/>
        public event FetchDVPortKeysCompletedEventHandler FetchDVPortKeysCompleted {
            // Removal matches on target object and method. A handler made from the same method on
            // the same object can be detached with a fresh method-group expression, but a lambda
            // must be detached with the exact delegate instance that was attached.
            add { fetchDVPortKeysCompleted += value; }
            remove { fetchDVPortKeysCompleted -= value; }
        }
        
        /// <remarks/>
        public event FetchDVPortsCompletedEventHandler FetchDVPortsCompleted {
            add { fetchDVPortsCompleted += value; }
            remove { fetchDVPortsCompleted -= value; }
        }
        
        /// <remarks/>
        public event QueryUsedVlanIdInDvsCompletedEventHandler QueryUsedVlanIdInDvsCompleted {
            add { queryUsedVlanIdInDvsCompleted += value; }
            remove { queryUsedVlanIdInDvsCompleted -= value; }
        }
        
        /// <remarks/>
        public event ReconfigureDvs_TaskCompletedEventHandler ReconfigureDvs_TaskCompleted {
            // Delegates are immutable, so each += or -= stores a new combined delegate in the
            // field rather than changing the old one. A copy of the field taken earlier keeps the
            // handler list it had at that moment.
            add { reconfigureDvs_TaskCompleted += value; }
            remove { reconfigureDvs_TaskCompleted -= value; }
        }
        
        /// <remarks/>
        public event PerformDvsProductSpecOperation_TaskCompletedEventHandler PerformDvsProductSpecOperation_TaskCompleted {
            add { performDvsProductSpecOperation_TaskCompleted += value; }
            remove { performDvsProductSpecOperation_TaskCompleted -= value; }
        }
        
        /// <remarks/>
        public event MergeDvs_TaskCompletedEventHandler MergeDvs_TaskCompleted {
            add { mergeDvs_TaskCompleted += value; }
            remove { mergeDvs_TaskCompleted -= value; }
        }
        
        /// <remarks/>
        public event AddDVPortgroup_TaskCompletedEventHandler AddDVPortgroup_TaskCompleted {
            add { addDVPortgroup_TaskCompleted += value; }
            remove { addDVPortgroup_TaskCompleted -= value; }
        }
        
        /// <remarks/>
        public event MoveDVPort_TaskCompletedEventHandler MoveDVPort_TaskCompleted {
            add { moveDVPort_TaskCompleted += value; }
            remove { moveDVPort_TaskCompleted -= value; }
        }
        
        /// <remarks/>
        public event UpdateDvsCapabilityCompletedEventHandler UpdateDvsCapabilityCompleted {
            add { updateDvsCapabilityCompleted += value; }
            remove { updateDvsCapabilityCompleted -= value; }
        }
        
        /// <remarks/>
        public event ReconfigureDVPort_TaskCompletedEventHandler ReconfigureDVPort_TaskCompleted {
            add { reconfigureDVPort_TaskCompleted += value; }
            remove { reconfigureDVPort_TaskCompleted -= value; }
        }
        
        /// <remarks/>
        public event RefreshDVPortStateCompletedEventHandler RefreshDVPortStateCompleted {
            // The field must have this event's handler type, because += and -= here need both
            // operands to be of the same delegate type.
            add { refreshDVPortStateCompleted += value; }
            remove { refreshDVPortStateCompleted -= value; }
        }
    }
}
