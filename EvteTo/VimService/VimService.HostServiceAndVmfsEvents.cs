/*
 * Exposes completion events for a SOAP client proxy. They cover host service control, the SNMP
 * agent and test notification, disk partitions, VMFS volumes and extents, HBA rescans and software
 * iSCSI enablement. Each event has explicit add and remove accessors. These only combine a handler
 * into, or take it out of, a delegate field named like the event with a lowercase first letter, so
 * the class keeps one delegate per operation. Nothing in this file raises those delegates; stored
 * handlers run only when the field itself is invoked.
 */
namespace EvteTo.VimService
{
    using System.Web.Services;
    using System.Web.Services.Protocols;
    using System.Xml.Serialization;

    public partial class VimService : System.Web.Services.Protocols.SoapHttpClientProtocol {
        
        /// <summary>
        /// Subscribing stores the handler in stopServiceCompleted rather than in a compiler-made
        /// field, so code in the class reads and invokes that named field directly; every event
        /// below works the same way with its own field.
        /// </summary>
        public event StopServiceCompletedEventHandler StopServiceCompleted {
            // Combining onto a null field yields the handler itself, so the first subscriber needs
            // no setup; adding the same handler twice makes it run twice each time the field is
            // invoked.
            add { stopServiceCompleted += value; }
            // Removal drops only the last matching occurrence of the handler, and removing one
            // that was never added leaves the field unchanged; once the last handler is removed
            // the field is null again.
            remove { stopServiceCompleted -= value; }
        }
        
        public event RestartServiceCompletedEventHandler RestartServiceCompleted {
            add { restartServiceCompleted += value; }
            remove { restartServiceCompleted -= value; }
        }
        
        public event UninstallServiceCompletedEventHandler UninstallServiceCompleted {
            add { uninstallServiceCompleted += value; }
            remove { uninstallServiceCompleted -= value; }
        }
        
        public event RefreshServicesCompletedEventHandler RefreshServicesCompleted {
            add { refreshServicesCompleted += value; }
            remove { refreshServicesCompleted -= value; }
        }
        
        public event ReconfigureSnmpAgentCompletedEventHandler ReconfigureSnmpAgentCompleted {
            add { reconfigureSnmpAgentCompleted += value; }
            remove { reconfigureSnmpAgentCompleted -= value; }
        }
        
        public event SendTestNotificationCompletedEventHandler SendTestNotificationCompleted {
            add { sendTestNotificationCompleted += value; }
            remove { sendTestNotificationCompleted -= value; }
        }
        
        /// <summary>
        /// Retrieve and the two Compute variants below each store handlers in separate fields, so a
        /// handler attached to one partition event is not called for the others.
        /// </summary>
        public event RetrieveDiskPartitionInfoCompletedEventHandler RetrieveDiskPartitionInfoCompleted {
            add { retrieveDiskPartitionInfoCompleted += value; }
            remove { retrieveDiskPartitionInfoCompleted -= value; }
        }
        
        public event ComputeDiskPartitionInfoCompletedEventHandler ComputeDiskPartitionInfoCompleted {
            add { computeDiskPartitionInfoCompleted += value; }
            remove { computeDiskPartitionInfoCompleted -= value; }
        }
        
        public event ComputeDiskPartitionInfoForResizeCompletedEventHandler ComputeDiskPartitionInfoForResizeCompleted {
            add { computeDiskPartitionInfoForResizeCompleted += value; }
            remove { computeDiskPartitionInfoForResizeCompleted -= value; }
        }
        
        public event UpdateDiskPartitionsCompletedEventHandler UpdateDiskPartitionsCompleted {
            add { updateDiskPartitionsCompleted += value; }
            remove { updateDiskPartitionsCompleted -= value; }
        }
        
        public event FormatVmfsCompletedEventHandler FormatVmfsCompleted {
            add { formatVmfsCompleted += value; }
            remove { formatVmfsCompleted -= value; }
        }
        
        public event MountVmfsVolumeCompletedEventHandler MountVmfsVolumeCompleted {
            add { mountVmfsVolumeCompleted += value; }
            remove { mountVmfsVolumeCompleted -= value; }
        }
        
        public event UnmountVmfsVolumeCompletedEventHandler UnmountVmfsVolumeCompleted {
            add { unmountVmfsVolumeCompleted += value; }
            remove { unmountVmfsVolumeCompleted -= value; }
        }
        
        /// <summary>
        /// This event and the two HBA rescan events further down are independent, so subscribing
        /// here gives no notice through RescanHbaCompleted or RescanAllHbaCompleted.
        /// </summary>
        public event RescanVmfsCompletedEventHandler RescanVmfsCompleted {
            add { rescanVmfsCompleted += value; }
            remove { rescanVmfsCompleted -= value; }
        }
        
        public event AttachVmfsExtentCompletedEventHandler AttachVmfsExtentCompleted {
            add { attachVmfsExtentCompleted += value; }
            remove { attachVmfsExtentCompleted -= value; }
        }
        
        public event ExpandVmfsExtentCompletedEventHandler ExpandVmfsExtentCompleted {
            add { expandVmfsExtentCompleted += value; }
            remove { expandVmfsExtentCompleted -= value; }
        }
        
        public event UpgradeVmfsCompletedEventHandler UpgradeVmfsCompleted {
            add { upgradeVmfsCompleted += value; }
            remove { upgradeVmfsCompleted -= value; }
        }
        
        public event UpgradeVmLayoutCompletedEventHandler UpgradeVmLayoutCompleted {
            add { upgradeVmLayoutCompleted += value; }
            remove { upgradeVmLayoutCompleted -= value; }
        }
        
        public event QueryUnresolvedVmfsVolumeCompletedEventHandler QueryUnresolvedVmfsVolumeCompleted {
            add { queryUnresolvedVmfsVolumeCompleted += value; }
            remove { queryUnresolvedVmfsVolumeCompleted -= value; }
        }
        
        /// <summary>
        /// Each accessor pair touches only its own field, so detaching a handler from one event
        /// never affects handlers on any other, even for related operations such as this resolve
        /// and the query event above.
        /// </summary>
        public event ResolveMultipleUnresolvedVmfsVolumesCompletedEventHandler ResolveMultipleUnresolvedVmfsVolumesCompleted {
            add { resolveMultipleUnresolvedVmfsVolumesCompleted += value; }
            remove { resolveMultipleUnresolvedVmfsVolumesCompleted -= value; }
        }
        
        public event UnmountForceMountedVmfsVolumeCompletedEventHandler UnmountForceMountedVmfsVolumeCompleted {
            add { unmountForceMountedVmfsVolumeCompleted += value; }
            remove { unmountForceMountedVmfsVolumeCompleted -= value; }
        }
        
        public event RescanHbaCompletedEventHandler RescanHbaCompleted {
            add { rescanHbaCompleted += value; }
            remove { rescanHbaCompleted -= value; }
        }
        
        public event RescanAllHbaCompletedEventHandler RescanAllHbaCompleted {
            add { rescanAllHbaCompleted += value; }
            remove { rescanAllHbaCompleted -= value; }
        }
        
        /// <summary>
        /// Follows the same combine and remove rules as every event above, with
        /// updateSoftwareInternetScsiEnabledCompleted as the field that holds its handlers.
        /// </summary>
        public event UpdateSoftwareInternetScsiEnabledCompletedEventHandler UpdateSoftwareInternetScsiEnabledCompleted {
            add { updateSoftwareInternetScsiEnabledCompleted += value; }
            remove { updateSoftwareInternetScsiEnabledCompleted -= value; }
        }
    }
}
