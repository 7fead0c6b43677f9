/*
 * Declares the SOAP HTTP client's completion events for disk partitions, firewall rulesets,
 * firmware configuration, system health, host image acceptance and NIC queries. Each event has
 * explicit add and remove accessors, so subscribing or unsubscribing only rebuilds that event's
 * own delegate field. Because the accessors are explicit, the event names cannot be invoked as
 * delegates inside the class, and any code that notifies subscribers must read the backing field
 * instead.
 */
namespace EvteTo.VimService {
    using System.Xml.Serialization;
    using System.Web.Services.Protocols;
    using System.Xml.Schema;
    using System.Web.Services;


    public partial class VimService : System.Web.Services.Protocols.SoapHttpClientProtocol {
        /// <remarks/>
        public event QueryAvailablePartitionCompletedEventHandler QueryAvailablePartitionCompleted {
            // Each event stores its handlers in its own private delegate field, named after the
            // event, and only += and -= on that field are done. Adding or removing touches no
            // other event's list.
            add { queryAvailablePartitionCompleted += value; }
            // Removing a handler that was never added, or removing from a field that is still
            // null, leaves the field as it was and throws nothing.
            remove { queryAvailablePartitionCompleted -= value; }
        }
        /// <remarks/>
        public event SelectActivePartitionCompletedEventHandler SelectActivePartitionCompleted {
            // Adding the same handler twice puts it in the list twice, so it would run twice per
            // notification.
            add { selectActivePartitionCompleted += value; }
            // Removing takes off only the last matching occurrence, so a handler added twice needs
            // two removals before it stops running.
            remove { selectActivePartitionCompleted -= value; }
        }
        /// <remarks/>
        public event QueryPartitionCreateOptionsCompletedEventHandler QueryPartitionCreateOptionsCompleted {
            // Adding null leaves the field unchanged.
            add { queryPartitionCreateOptionsCompleted += value; }
            remove { queryPartitionCreateOptionsCompleted -= value; }
        }
        /// <remarks/>
        public event QueryPartitionCreateDescCompletedEventHandler QueryPartitionCreateDescCompleted {
            // Delegates are immutable, so += stores a new combined delegate in the field. A copy
            // read before the add keeps the old list.
            add { queryPartitionCreateDescCompleted += value; }
            remove { queryPartitionCreateDescCompleted -= value; }
        }
        /// <remarks/>
        public event CreateDiagnosticPartitionCompletedEventHandler CreateDiagnosticPartitionCompleted {
            // If the stored delegate is invoked, handlers run in the order they were added.
            add { createDiagnosticPartitionCompleted += value; }
            remove { createDiagnosticPartitionCompleted -= value; }
        }
        /// <remarks/>
        public event EsxAgentHostManagerUpdateConfigCompletedEventHandler EsxAgentHostManagerUpdateConfigCompleted {
            // Removal matches by target object and method. Keep the handler in a variable if it
            // must be removed later, because a lambda written again at the removal site compiles
            // to a different method and matches nothing.
            add { esxAgentHostManagerUpdateConfigCompleted += value; }
            remove { esxAgentHostManagerUpdateConfigCompleted -= value; }
        }
        /// <remarks/>
        public event UpdateDefaultPolicyCompletedEventHandler UpdateDefaultPolicyCompleted {
            // A subscribed handler holds a reference to its target object, so that object stays
            // reachable for as long as this client instance does, unless the handler is removed.
            add { updateDefaultPolicyCompleted += value; }
            remove { updateDefaultPolicyCompleted -= value; }
        }
        /// <remarks/>
        public event EnableRulesetCompletedEventHandler EnableRulesetCompleted {
            add { enableRulesetCompleted += value; }
            remove { enableRulesetCompleted -= value; }
        }
        /// <remarks/>
        public event DisableRulesetCompletedEventHandler DisableRulesetCompleted {
            // Disabling and enabling rulesets report through separate events. A handler added for
            // one is never called for the other unless it is also added there.
            add { disableRulesetCompleted += value; }
            remove { disableRulesetCompleted -= value; }
        }
        /// <remarks/>
        public event UpdateRulesetCompletedEventHandler UpdateRulesetCompleted {
            add { updateRulesetCompleted += value; }
            remove { updateRulesetCompleted -= value; }
        }
        /// <remarks/>
        public event RefreshFirewallCompletedEventHandler RefreshFirewallCompleted {
            add { refreshFirewallCompleted += value; }
            remove { refreshFirewallCompleted -= value; }
        }
        /// <remarks/>
        public event ResetFirmwareToFactoryDefaultsCompletedEventHandler ResetFirmwareToFactoryDefaultsCompleted {
            // The handler type is specific to this event. A delegate instance of another handler
            // type cannot be added here even if the signatures match, though a method group with a
            // compatible signature converts.
            add { resetFirmwareToFactoryDefaultsCompleted += value; }
            remove { resetFirmwareToFactoryDefaultsCompleted -= value; }
        }
        /// <remarks/>
        public event BackupFirmwareConfigurationCompletedEventHandler BackupFirmwareConfigurationCompleted {
            add { backupFirmwareConfigurationCompleted += value; }
            remove { backupFirmwareConfigurationCompleted -= value; }
        }
        /// <remarks/>
        public event QueryFirmwareConfigUploadURLCompletedEventHandler QueryFirmwareConfigUploadURLCompleted {
            // Unsubscribing here after a notification has started does not stop it, because the
            // invocation already uses the list it read.
            add { queryFirmwareConfigUploadURLCompleted += value; }
            remove { queryFirmwareConfigUploadURLCompleted -= value; }
        }
        /// <remarks/>
        public event RestoreFirmwareConfigurationCompletedEventHandler RestoreFirmwareConfigurationCompleted {
            add { restoreFirmwareConfigurationCompleted += value; }
            remove { restoreFirmwareConfigurationCompleted -= value; }
        }
        /// <remarks/>
        public event RefreshHealthStatusSystemCompletedEventHandler RefreshHealthStatusSystemCompleted {
            add { refreshHealthStatusSystemCompleted += value; }
            remove { refreshHealthStatusSystemCompleted -= value; }
        }
        /// <remarks/>
        public event ResetSystemHealthInfoCompletedEventHandler ResetSystemHealthInfoCompleted {
            add { resetSystemHealthInfoCompleted += value; }
            remove { resetSystemHealthInfoCompleted -= value; }
        }
        /// <remarks/>
        public event HostImageConfigGetAcceptanceCompletedEventHandler HostImageConfigGetAcceptanceCompleted {
            add { hostImageConfigGetAcceptanceCompleted += value; }
            remove { hostImageConfigGetAcceptanceCompleted -= value; }
        }
        /// <remarks/>
        public event HostImageConfigGetProfileCompletedEventHandler HostImageConfigGetProfileCompleted {
            add { hostImageConfigGetProfileCompleted += value; }
            remove { hostImageConfigGetProfileCompleted -= value; }
        }
        /// <remarks/>
        public event UpdateHostImageAcceptanceLevelCompletedEventHandler UpdateHostImageAcceptanceLevelCompleted {
            add { updateHostImageAcceptanceLevelCompleted += value; }
            remove { updateHostImageAcceptanceLevelCompleted -= value; }
        }
        /// <remarks/>
        public event QueryVnicStatusCompletedEventHandler QueryVnicStatusCompleted {
            // The vnic and pnic status events have separate handler types and separate fields.
            // Subscribing to one does nothing for the other.
            add { queryVnicStatusCompleted += value; }
            remove { queryVnicStatusCompleted -= value; }
        }
        /// <remarks/>
        public event QueryPnicStatusCompletedEventHandler QueryPnicStatusCompleted {
            add { queryPnicStatusCompleted += value; }
            remove { queryPnicStatusCompleted -= value; }
        }
        /// <remarks/>
        public event QueryBoundVnicsCompletedEventHandler QueryBoundVnicsCompleted {
            add { queryBoundVnicsCompleted += value; }
            remove { queryBoundVnicsCompleted -= value; }
        }
        /// <remarks/>
        public event QueryCandidateNicsCompletedEventHandler QueryCandidateNicsCompleted {
            // Clearing every subscriber of an event means removing each handler one at a time,
            // because the accessors offer no way to reset the field to null.
            add { queryCandidateNicsCompleted += value; }
            remove { queryCandidateNicsCompleted -= value; }
        }
    }
}
