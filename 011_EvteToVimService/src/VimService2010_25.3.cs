namespace EvteTo.VimService {
    using System.Xml.Serialization;
    using System.Web.Services.Protocols;
    using System.Web.Services;
    
    
    public partial class VimService : System.Web.Services.Protocols.SoapHttpClientProtocol {
        
        /// <remarks/>
        public event UpdateInternetScsiDiscoveryPropertiesCompletedEventHandler UpdateInternetScsiDiscoveryPropertiesCompleted {
            // The handler is combined into the field rl with +=, so adding the same handler twice
            // makes it run twice per completion. Adding null leaves the field as it was.
            add { rl += value; }
            // Removal takes out only the last matching occurrence, so one handler that was added
            // twice still runs once. Removing a handler that was never added, or null, changes
            // nothing. Removing the last handler sets rl back to null.
            remove { rl -= value; }
        }

        /// <remarks/>
        public event UpdateInternetScsiAuthenticationPropertiesCompletedEventHandler UpdateInternetScsiAuthenticationPropertiesCompleted {
            // Each event has its own field, so a handler for one operation never receives another
            // operation's completion. Here that field is rm.
            add { rm += value; }
            remove { rm -= value; }
        }

        /// <remarks/>
        public event UpdateInternetScsiDigestPropertiesCompletedEventHandler UpdateInternetScsiDigestPropertiesCompleted {
            // Same add and remove rules as UpdateInternetScsiDiscoveryPropertiesCompleted, with rn
            // as the field.
            add { rn += value; }
            remove { rn -= value; }
        }

        /// <remarks/>
        public event UpdateInternetScsiAdvancedOptionsCompletedEventHandler UpdateInternetScsiAdvancedOptionsCompleted {
            add { ro += value; }
            remove { ro -= value; }
        }

        /// <remarks/>
        public event UpdateInternetScsiIPPropertiesCompletedEventHandler UpdateInternetScsiIPPropertiesCompleted {
            add { rp += value; }
            remove { rp -= value; }
        }

        /// <remarks/>
        public event UpdateInternetScsiNameCompletedEventHandler UpdateInternetScsiNameCompleted {
            add { rq += value; }
            remove { rq -= value; }
        }

        /// <remarks/>
        public event UpdateInternetScsiAliasCompletedEventHandler UpdateInternetScsiAliasCompleted {
            add { rr += value; }
            remove { rr -= value; }
        }

        /// <remarks/>
        public event AddInternetScsiSendTargetsCompletedEventHandler AddInternetScsiSendTargetsCompleted {
            add { rs += value; }
            remove { rs -= value; }
        }

        /// <remarks/>
        public event RemoveInternetScsiSendTargetsCompletedEventHandler RemoveInternetScsiSendTargetsCompleted {
            add { rt += value; }
            remove { rt -= value; }
        }

        /// <remarks/>
        public event AddInternetScsiStaticTargetsCompletedEventHandler AddInternetScsiStaticTargetsCompleted {
            add { ru += value; }
            remove { ru -= value; }
        }

        /// <remarks/>
        public event RemoveInternetScsiStaticTargetsCompletedEventHandler RemoveInternetScsiStaticTargetsCompleted {
            add { rv += value; }
            remove { rv -= value; }
        }

        /// <remarks/>
        public event EnableMultipathPathCompletedEventHandler EnableMultipathPathCompleted {
            // EnableMultipathPathCompleted and DisableMultipathPathCompleted use separate fields
            // (rw and rx), so a handler attached to one is never called for the other.
            add { rw += value; }
            remove { rw -= value; }
        }

        /// <remarks/>
        public event DisableMultipathPathCompletedEventHandler DisableMultipathPathCompleted {
            add { rx += value; }
            remove { rx -= value; }
        }

        /// <remarks/>
        public event SetMultipathLunPolicyCompletedEventHandler SetMultipathLunPolicyCompleted {
            add { ry += value; }
            remove { ry -= value; }
        }

        /// <remarks/>
        public event QueryPathSelectionPolicyOptionsCompletedEventHandler QueryPathSelectionPolicyOptionsCompleted {
            add { rz += value; }
            remove { rz -= value; }
        }

        /// <remarks/>
        public event QueryStorageArrayTypePolicyOptionsCompletedEventHandler QueryStorageArrayTypePolicyOptionsCompleted {
            add { sa += value; }
            remove { sa -= value; }
        }

        /// <remarks/>
        public event UpdateScsiLunDisplayNameCompletedEventHandler UpdateScsiLunDisplayNameCompleted {
            add { sb += value; }
            remove { sb -= value; }
        }

        /// <remarks/>
        public event DetachScsiLunCompletedEventHandler DetachScsiLunCompleted {
            // DetachScsiLunCompleted and AttachScsiLunCompleted likewise keep separate fields (sc
            // and sd), so each must be subscribed on its own.
            add { sc += value; }
            remove { sc -= value; }
        }

        /// <remarks/>
        public event AttachScsiLunCompletedEventHandler AttachScsiLunCompleted {
            add { sd += value; }
            remove { sd -= value; }
        }

        /// <remarks/>
        public event RefreshStorageSystemCompletedEventHandler RefreshStorageSystemCompleted {
            add { se += value; }
            remove { se -= value; }
        }

        /// <remarks/>
        public event DiscoverFcoeHbasCompletedEventHandler DiscoverFcoeHbasCompleted {
            add { sf += value; }
            remove { sf -= value; }
        }

        /// <remarks/>
        public event MarkForRemovalCompletedEventHandler MarkForRemovalCompleted {
            add { sg += value; }
            remove { sg -= value; }
        }

        /// <remarks/>
        public event UpdateIpConfigCompletedEventHandler UpdateIpConfigCompleted {
            // The field sh holds this event's whole handler list; code that reads sh directly sees
            // every subscriber or null.
            add { sh += value; }
            remove { sh -= value; }
        }
    }
}
