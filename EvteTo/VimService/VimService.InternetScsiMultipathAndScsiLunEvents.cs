namespace EvteTo.VimService {
    using System.Xml.Serialization;
    using System.Web.Services.Protocols;
    using System.Web.Services;
    
    
    public partial class VimService : System.Web.Services.Protocols.SoapHttpClientProtocol {
        
        /// <remarks/>
        public event UpdateInternetScsiDiscoveryPropertiesCompletedEventHandler UpdateInternetScsiDiscoveryPropertiesCompleted {
            // The handler is combined into its field with +=, so adding the same handler twice
            // makes it run twice per completion. Adding null leaves the field as it was.
            add { updateInternetScsiDiscoveryPropertiesCompleted += value; }
            // Removal takes out only the last matching occurrence, so one handler that was added
            // twice still runs once. Removing a handler that was never added, or null, changes
            // nothing. Removing the last handler sets the field back to null.
            remove { updateInternetScsiDiscoveryPropertiesCompleted -= value; }
        }

        /// <remarks/>
        public event UpdateInternetScsiAuthenticationPropertiesCompletedEventHandler UpdateInternetScsiAuthenticationPropertiesCompleted {
            // Each event has its own field, so a handler for one operation never receives another
            // operation's completion.
            add { updateInternetScsiAuthenticationPropertiesCompleted += value; }
            remove { updateInternetScsiAuthenticationPropertiesCompleted -= value; }
        }

        /// <remarks/>
        public event UpdateInternetScsiDigestPropertiesCompletedEventHandler UpdateInternetScsiDigestPropertiesCompleted {
            // Same add and remove rules as UpdateInternetScsiDiscoveryPropertiesCompleted, with its
            // own field.
            add { updateInternetScsiDigestPropertiesCompleted += value; }
            remove { updateInternetScsiDigestPropertiesCompleted -= value; }
        }

        /// <remarks/>
        public event UpdateInternetScsiAdvancedOptionsCompletedEventHandler UpdateInternetScsiAdvancedOptionsCompleted {
            add { updateInternetScsiAdvancedOptionsCompleted += value; }
            remove { updateInternetScsiAdvancedOptionsCompleted -= value; }
        }

        /// <remarks/>
        public event UpdateInternetScsiIPPropertiesCompletedEventHandler UpdateInternetScsiIPPropertiesCompleted {
            add { updateInternetScsiIPPropertiesCompleted += value; }
            remove { updateInternetScsiIPPropertiesCompleted -= value; }
        }

        /// <remarks/>
        public event UpdateInternetScsiNameCompletedEventHandler UpdateInternetScsiNameCompleted {
            add { updateInternetScsiNameCompleted += value; }
            remove { updateInternetScsiNameCompleted -= value; }
        }

        /// <remarks/>
        public event UpdateInternetScsiAliasCompletedEventHandler UpdateInternetScsiAliasCompleted {
            add { updateInternetScsiAliasCompleted += value; }
            remove { updateInternetScsiAliasCompleted -= value; }
        }

        /// <remarks/>
        public event AddInternetScsiSendTargetsCompletedEventHandler AddInternetScsiSendTargetsCompleted {
            add { addInternetScsiSendTargetsCompleted += value; }
            remove { addInternetScsiSendTargetsCompleted -= value; }
        }

        /// <remarks/>
        public event RemoveInternetScsiSendTargetsCompletedEventHandler RemoveInternetScsiSendTargetsCompleted {
            add { removeInternetScsiSendTargetsCompleted += value; }
            remove { removeInternetScsiSendTargetsCompleted -= value; }
        }

        /// <remarks/>
        public event AddInternetScsiStaticTargetsCompletedEventHandler AddInternetScsiStaticTargetsCompleted {
            add { addInternetScsiStaticTargetsCompleted += value; }
            remove { addInternetScsiStaticTargetsCompleted -= value; }
        }

        /// <remarks/>
        public event RemoveInternetScsiStaticTargetsCompletedEventHandler RemoveInternetScsiStaticTargetsCompleted {
            add { removeInternetScsiStaticTargetsCompleted += value; }
            remove { removeInternetScsiStaticTargetsCompleted -= value; }
        }

        /// <remarks/>
        public event EnableMultipathPathCompletedEventHandler EnableMultipathPathCompleted {
            // EnableMultipathPathCompleted and DisableMultipathPathCompleted use separate fields
            // of their own names, so a handler attached to one is never called for the other.
            add { enableMultipathPathCompleted += value; }
            remove { enableMultipathPathCompleted -= value; }
        }

        /// <remarks/>
        public event DisableMultipathPathCompletedEventHandler DisableMultipathPathCompleted {
            add { disableMultipathPathCompleted += value; }
            remove { disableMultipathPathCompleted -= value; }
        }

        /// <remarks/>
        public event SetMultipathLunPolicyCompletedEventHandler SetMultipathLunPolicyCompleted {
            add { setMultipathLunPolicyCompleted += value; }
            remove { setMultipathLunPolicyCompleted -= value; }
        }

        /// <remarks/>
        public event QueryPathSelectionPolicyOptionsCompletedEventHandler QueryPathSelectionPolicyOptionsCompleted {
            add { queryPathSelectionPolicyOptionsCompleted += value; }
            remove { queryPathSelectionPolicyOptionsCompleted -= value; }
        }

        /// <remarks/>
        public event QueryStorageArrayTypePolicyOptionsCompletedEventHandler QueryStorageArrayTypePolicyOptionsCompleted {
            add { queryStorageArrayTypePolicyOptionsCompleted += value; }
            remove { queryStorageArrayTypePolicyOptionsCompleted -= value; }
        }

        /// <remarks/>
        public event UpdateScsiLunDisplayNameCompletedEventHandler UpdateScsiLunDisplayNameCompleted {
            add { updateScsiLunDisplayNameCompleted += value; }
            remove { updateScsiLunDisplayNameCompleted -= value; }
        }

        /// <remarks/>
        public event DetachScsiLunCompletedEventHandler DetachScsiLunCompleted {
            // DetachScsiLunCompleted and AttachScsiLunCompleted likewise keep separate
            // fields, so each must be subscribed on its own.
            add { detachScsiLunCompleted += value; }
            remove { detachScsiLunCompleted -= value; }
        }

        /// <remarks/>
        public event AttachScsiLunCompletedEventHandler AttachScsiLunCompleted {
            add { attachScsiLunCompleted += value; }
            remove { attachScsiLunCompleted -= value; }
        }

        /// <remarks/>
        public event RefreshStorageSystemCompletedEventHandler RefreshStorageSystemCompleted {
            add { refreshStorageSystemCompleted += value; }
            remove { refreshStorageSystemCompleted -= value; }
        }

        /// <remarks/>
        public event DiscoverFcoeHbasCompletedEventHandler DiscoverFcoeHbasCompleted {
            add { discoverFcoeHbasCompleted += value; }
            remove { discoverFcoeHbasCompleted -= value; }
        }

        /// <remarks/>
        public event MarkForRemovalCompletedEventHandler MarkForRemovalCompleted {
            add { markForRemovalCompleted += value; }
            remove { markForRemovalCompleted -= value; }
        }

        /// <remarks/>
        public event UpdateIpConfigCompletedEventHandler UpdateIpConfigCompleted {
            // The field sh holds this event's whole handler list; code that reads sh directly sees
            // every subscriber or null.
            add { updateIpConfigCompleted += value; }
            remove { updateIpConfigCompleted -= value; }
        }
    }
}
