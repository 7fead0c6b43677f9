namespace EvteTo.VimService
{
    using System.Web.Services;
    using System.Web.Services.Protocols;
    using System.Xml.Serialization;

    public partial class VimService : System.Web.Services.Protocols.SoapHttpClientProtocol {
        
        /// <summary>
        /// Each event stores its handlers in a private delegate field of this partial class, so the
        /// type has no compiler-generated backing field of its own. Subscribing adds the handler to
        /// that field and unsubscribing removes it, using ordinary delegate combine and remove.
        /// These accessors take no lock, so adding and removing handlers from several threads at
        /// once can lose a subscription.
        /// </summary>
        public event StopServiceCompletedEventHandler StopServiceCompleted {
            // Adding the same handler twice puts two entries in the invocation list, and it will
            // be called twice for a single completion.
            add { qn += value; }
            // Removing a handler that was never added leaves the field unchanged. With duplicate
            // entries, one removal takes out only the last matching entry.
            remove { qn -= value; }
        }
        
        public event RestartServiceCompletedEventHandler RestartServiceCompleted {
            add { qo += value; }
            remove { qo -= value; }
        }
        
        public event UninstallServiceCompletedEventHandler UninstallServiceCompleted {
            add { qp += value; }
            remove { qp -= value; }
        }
        
        public event RefreshServicesCompletedEventHandler RefreshServicesCompleted {
            add { qq += value; }
            remove { qq -= value; }
        }
        
        public event ReconfigureSnmpAgentCompletedEventHandler ReconfigureSnmpAgentCompleted {
            add { qr += value; }
            remove { qr -= value; }
        }
        
        public event SendTestNotificationCompletedEventHandler SendTestNotificationCompleted {
            add { qs += value; }
            remove { qs -= value; }
        }
        
        public event RetrieveDiskPartitionInfoCompletedEventHandler RetrieveDiskPartitionInfoCompleted {
            add { qt += value; }
            remove { qt -= value; }
        }
        
        public event ComputeDiskPartitionInfoCompletedEventHandler ComputeDiskPartitionInfoCompleted {
            add { qu += value; }
            remove { qu -= value; }
        }
        
        public event ComputeDiskPartitionInfoForResizeCompletedEventHandler ComputeDiskPartitionInfoForResizeCompleted {
            add { qv += value; }
            remove { qv -= value; }
        }
        
        public event UpdateDiskPartitionsCompletedEventHandler UpdateDiskPartitionsCompleted {
            add { qw += value; }
            remove { qw -= value; }
        }
        
        public event FormatVmfsCompletedEventHandler FormatVmfsCompleted {
            add { qx += value; }
            remove { qx -= value; }
        }
        
        public event MountVmfsVolumeCompletedEventHandler MountVmfsVolumeCompleted {
            add { qy += value; }
            remove { qy -= value; }
        }
        
        public event UnmountVmfsVolumeCompletedEventHandler UnmountVmfsVolumeCompleted {
            add { qz += value; }
            remove { qz -= value; }
        }
        
        /// <summary>
        /// This field and the ones after it continue a single naming sequence with the fields
        /// above. Each event must keep its own field, or raising one operation's completion would
        /// call the handlers of another.
        /// </summary>
        public event RescanVmfsCompletedEventHandler RescanVmfsCompleted {
            add { ra += value; }
            remove { ra -= value; }
        }
        
        public event AttachVmfsExtentCompletedEventHandler AttachVmfsExtentCompleted {
            add { rb += value; }
            remove { rb -= value; }
        }
        
        public event ExpandVmfsExtentCompletedEventHandler ExpandVmfsExtentCompleted {
            add { rc += value; }
            remove { rc -= value; }
        }
        
        public event UpgradeVmfsCompletedEventHandler UpgradeVmfsCompleted {
            add { rd += value; }
            remove { rd -= value; }
        }
        
        public event UpgradeVmLayoutCompletedEventHandler UpgradeVmLayoutCompleted {
            add { re += value; }
            remove { re -= value; }
        }
        
        public event QueryUnresolvedVmfsVolumeCompletedEventHandler QueryUnresolvedVmfsVolumeCompleted {
            add { rf += value; }
            remove { rf -= value; }
        }
        
        public event ResolveMultipleUnresolvedVmfsVolumesCompletedEventHandler ResolveMultipleUnresolvedVmfsVolumesCompleted {
            add { rg += value; }
            remove { rg -= value; }
        }
        
        public event UnmountForceMountedVmfsVolumeCompletedEventHandler UnmountForceMountedVmfsVolumeCompleted {
            add { rh += value; }
            remove { rh -= value; }
        }
        
        public event RescanHbaCompletedEventHandler RescanHbaCompleted {
            add { ri += value; }
            remove { ri -= value; }
        }
        
        public event RescanAllHbaCompletedEventHandler RescanAllHbaCompleted {
            add { rj += value; }
            remove { rj -= value; }
        }
        
        /// <summary>
        /// Handlers for this event are called only through the field behind it. Clearing or
        /// replacing that field elsewhere drops every subscriber without going through this remove
        /// accessor.
        /// </summary>
        public event UpdateSoftwareInternetScsiEnabledCompletedEventHandler UpdateSoftwareInternetScsiEnabledCompleted {
            add { rk += value; }
            remove { rk -= value; }
        }
    }
}
