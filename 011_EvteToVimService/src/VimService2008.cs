namespace EvteTo.VimService {
    using System.Xml.Serialization;
    using System.Web.Services.Protocols;
    using System.Xml.Schema;
    using System.Web.Services;


    public partial class VimService : System.Web.Services.Protocols.SoapHttpClientProtocol {
        /// <remarks/>
        public event QueryAvailablePartitionCompletedEventHandler QueryAvailablePartitionCompleted {
            // Each event stores its handlers in its own private delegate field, here nn, and only
            // += and -= on that field are done. Adding or removing touches no other event's list.
            add { nn += value; }
            // Removing a handler that was never added leaves the list unchanged and throws
            // nothing. If the same handler was added twice, one removal takes off only one copy.
            remove { nn -= value; }
        }
        /// <remarks/>
        public event SelectActivePartitionCompletedEventHandler SelectActivePartitionCompleted {
            add { np += value; }
            remove { np -= value; }
        }
        /// <remarks/>
        public event QueryPartitionCreateOptionsCompletedEventHandler QueryPartitionCreateOptionsCompleted {
            add { nq += value; }
            remove { nq -= value; }
        }
        /// <remarks/>
        public event QueryPartitionCreateDescCompletedEventHandler QueryPartitionCreateDescCompleted {
            add { nr += value; }
            remove { nr -= value; }
        }
        /// <remarks/>
        public event CreateDiagnosticPartitionCompletedEventHandler CreateDiagnosticPartitionCompleted {
            add { ns += value; }
            remove { ns -= value; }
        }
        /// <remarks/>
        public event EsxAgentHostManagerUpdateConfigCompletedEventHandler EsxAgentHostManagerUpdateConfigCompleted {
            add { nt += value; }
            remove { nt -= value; }
        }
        /// <remarks/>
        public event UpdateDefaultPolicyCompletedEventHandler UpdateDefaultPolicyCompleted {
            add { nu += value; }
            remove { nu -= value; }
        }
        /// <remarks/>
        public event EnableRulesetCompletedEventHandler EnableRulesetCompleted {
            add { nv += value; }
            remove { nv -= value; }
        }
        /// <remarks/>
        public event DisableRulesetCompletedEventHandler DisableRulesetCompleted {
            add { nw += value; }
            remove { nw -= value; }
        }
        /// <remarks/>
        public event UpdateRulesetCompletedEventHandler UpdateRulesetCompleted {
            // The name letters skip nx, going from nw straight to ny. Keep each event tied to
            // exactly the field it uses now, so no two events end up sharing one list.
            add { ny += value; }
            remove { ny -= value; }
        }
        /// <remarks/>
        public event RefreshFirewallCompletedEventHandler RefreshFirewallCompleted {
            add { nz += value; }
            remove { nz -= value; }
        }
        /// <remarks/>
        public event ResetFirmwareToFactoryDefaultsCompletedEventHandler ResetFirmwareToFactoryDefaultsCompleted {
            add { oa += value; }
            remove { oa -= value; }
        }
        /// <remarks/>
        public event BackupFirmwareConfigurationCompletedEventHandler BackupFirmwareConfigurationCompleted {
            add { ob += value; }
            remove { ob -= value; }
        }
        /// <remarks/>
        public event QueryFirmwareConfigUploadURLCompletedEventHandler QueryFirmwareConfigUploadURLCompleted {
            add { oc += value; }
            remove { oc -= value; }
        }
        /// <remarks/>
        public event RestoreFirmwareConfigurationCompletedEventHandler RestoreFirmwareConfigurationCompleted {
            add { od += value; }
            remove { od -= value; }
        }
        /// <remarks/>
        public event RefreshHealthStatusSystemCompletedEventHandler RefreshHealthStatusSystemCompleted {
            add { oe += value; }
            remove { oe -= value; }
        }
        /// <remarks/>
        public event ResetSystemHealthInfoCompletedEventHandler ResetSystemHealthInfoCompleted {
            // The backing field of is a verbatim name, because "of" is only a contextual keyword
            // in C#. Renaming it means changing both the add and remove accessors.
            add { of += value; }
            remove { of -= value; }
        }
        /// <remarks/>
        public event HostImageConfigGetAcceptanceCompletedEventHandler HostImageConfigGetAcceptanceCompleted {
            add { og += value; }
            remove { og -= value; }
        }
        /// <remarks/>
        public event HostImageConfigGetProfileCompletedEventHandler HostImageConfigGetProfileCompleted {
            add { oh += value; }
            remove { oh -= value; }
        }
        /// <remarks/>
        public event UpdateHostImageAcceptanceLevelCompletedEventHandler UpdateHostImageAcceptanceLevelCompleted {
            add { oi += value; }
            remove { oi -= value; }
        }
        /// <remarks/>
        public event QueryVnicStatusCompletedEventHandler QueryVnicStatusCompleted {
            add { oj += value; }
            remove { oj -= value; }
        }
        /// <remarks/>
        public event QueryPnicStatusCompletedEventHandler QueryPnicStatusCompleted {
            // Like every accessor here, this one takes no lock. Subscribing or unsubscribing from
            // several threads at once can lose a handler, because += on a delegate field reads the
            // field, combines and then writes it back.
            add { ok += value; }
            remove { ok -= value; }
        }
        /// <remarks/>
        public event QueryBoundVnicsCompletedEventHandler QueryBoundVnicsCompleted {
            add { ol += value; }
            remove { ol -= value; }
        }
        /// <remarks/>
        public event QueryCandidateNicsCompletedEventHandler QueryCandidateNicsCompleted {
            add { om += value; }
            remove { om -= value; }
        }
    }
}
