namespace EvteTo.VimService {

    [System.Xml.Serialization.XmlSerializerAssemblyAttribute("VimService2010_25.XmlSerializers")]
    [System.Xml.Serialization.XmlIncludeAttribute(typeof(MissingObject[]))]
    [System.Xml.Serialization.XmlIncludeAttribute(typeof(ObjectUpdate[]))]
    [System.Xml.Serialization.XmlIncludeAttribute(typeof(PropertyChange[]))]
    [System.Xml.Serialization.XmlIncludeAttribute(typeof(MissingProperty[]))]
    [System.Xml.Serialization.XmlIncludeAttribute(typeof(PerfCounterInfo[]))]
    [System.Xml.Serialization.XmlIncludeAttribute(typeof(PerfMetricId[]))]
    [System.Xml.Serialization.XmlIncludeAttribute(typeof(PerfQuerySpec[]))]
    [System.Xml.Serialization.XmlIncludeAttribute(typeof(PerfSampleInfo[]))]
    [System.Xml.Serialization.XmlIncludeAttribute(typeof(PerfMetricSeries[]))]
    [System.Xml.Serialization.XmlIncludeAttribute(typeof(PerfMetricSeriesCSV[]))]
    [System.Xml.Serialization.XmlIncludeAttribute(typeof(PerfEntityMetricBase[]))]
    [System.Xml.Serialization.XmlIncludeAttribute(typeof(VirtualMachineSummary[]))]
    [System.Xml.Serialization.XmlInclude(typeof(PropertyFilterUpdate[]))]
    [System.Xml.Serialization.XmlIncludeAttribute(typeof(ObjectContent[]))]
    [System.Xml.Serialization.XmlIncludeAttribute(typeof(DynamicArray))]
    [System.Xml.Serialization.XmlIncludeAttribute(typeof(DynamicData))]
    [System.Xml.Serialization.XmlIncludeAttribute(typeof(DynamicProperty[]))]
    [System.Xml.Serialization.XmlIncludeAttribute(typeof(KeyAnyValue[]))]
    [System.Xml.Serialization.XmlIncludeAttribute(typeof(LocalizableMessage[]))]
    [System.Xml.Serialization.XmlIncludeAttribute(typeof(MethodFault[]))]
    [System.Xml.Serialization.XmlIncludeAttribute(typeof(string[]))]
    [System.Xml.Serialization.XmlIncludeAttribute(typeof(object[]))]
    [System.Xml.Serialization.XmlIncludeAttribute(typeof(ManagedObjectReference[]))]
    [System.Xml.Serialization.XmlIncludeAttribute(typeof(bool[]))]
    [System.Xml.Serialization.XmlIncludeAttribute(typeof(sbyte[]))]
    [System.Xml.Serialization.XmlIncludeAttribute(typeof(int[]))]
    [System.Xml.Serialization.XmlIncludeAttribute(typeof(long[]))]
    [System.Xml.Serialization.XmlIncludeAttribute(typeof(short[]))]
    [System.Xml.Serialization.XmlIncludeAttribute(typeof(PropertyFilterSpec[]))]
    [System.Xml.Serialization.XmlIncludeAttribute(typeof(PropertySpec[]))]
    [System.Xml.Serialization.XmlIncludeAttribute(typeof(ObjectSpec[]))]
    [System.Xml.Serialization.XmlIncludeAttribute(typeof(SelectionSpec[]))]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1")]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.Web.Services.WebServiceBindingAttribute(Name="VimBinding", Namespace="urn:vim25")]
    public partial class VimService : System.Web.Services.Protocols.SoapHttpClientProtocol {
        /// <remarks/>
        public event DisableHyperThreadingCompletedEventHandler DisableHyperThreadingCompleted {
            add {
                DisableHyperThreadingCompletedEventHandler seen = disableHyperThreadingCompleted, expected;
                do {
                    expected = seen;
                    seen = System.Threading.Interlocked.CompareExchange(ref disableHyperThreadingCompleted, (DisableHyperThreadingCompletedEventHandler)System.Delegate.Combine(expected, value), expected);
                } while (!object.ReferenceEquals(seen, expected));
            }
            remove {
                DisableHyperThreadingCompletedEventHandler seen = disableHyperThreadingCompleted, expected;
                do {
                    expected = seen;
                    seen = System.Threading.Interlocked.CompareExchange(ref disableHyperThreadingCompleted, (DisableHyperThreadingCompletedEventHandler)System.Delegate.Remove(expected, value), expected);
                } while (!object.ReferenceEquals(seen, expected));
            }
        }
        /// <remarks/>
        public event SearchDatastore_TaskCompletedEventHandler SearchDatastore_TaskCompleted {
            add {
                SearchDatastore_TaskCompletedEventHandler seen = searchDatastore_TaskCompleted, expected;
                do {
                    expected = seen;
                    seen = System.Threading.Interlocked.CompareExchange(ref searchDatastore_TaskCompleted, (SearchDatastore_TaskCompletedEventHandler)System.Delegate.Combine(expected, value), expected);
                } while (!object.ReferenceEquals(seen, expected));
            }
            remove {
                SearchDatastore_TaskCompletedEventHandler seen = searchDatastore_TaskCompleted, expected;
                do {
                    expected = seen;
                    seen = System.Threading.Interlocked.CompareExchange(ref searchDatastore_TaskCompleted, (SearchDatastore_TaskCompletedEventHandler)System.Delegate.Remove(expected, value), expected);
                } while (!object.ReferenceEquals(seen, expected));
            }
        }
        /// <remarks/>
        public event SearchDatastoreSubFolders_TaskCompletedEventHandler SearchDatastoreSubFolders_TaskCompleted {
            add {
                SearchDatastoreSubFolders_TaskCompletedEventHandler seen = searchDatastoreSubFolders_TaskCompleted, expected;
                do {
                    expected = seen;
                    seen = System.Threading.Interlocked.CompareExchange(ref searchDatastoreSubFolders_TaskCompleted, (SearchDatastoreSubFolders_TaskCompletedEventHandler)System.Delegate.Combine(expected, value), expected);
                } while (!object.ReferenceEquals(seen, expected));
            }
            remove {
                SearchDatastoreSubFolders_TaskCompletedEventHandler seen = searchDatastoreSubFolders_TaskCompleted, expected;
                do {
                    expected = seen;
                    seen = System.Threading.Interlocked.CompareExchange(ref searchDatastoreSubFolders_TaskCompleted, (SearchDatastoreSubFolders_TaskCompletedEventHandler)System.Delegate.Remove(expected, value), expected);
                } while (!object.ReferenceEquals(seen, expected));
            }
        }
        /// <remarks/>
        public event DeleteFileCompletedEventHandler DeleteFileCompleted {
            add {
                DeleteFileCompletedEventHandler seen = deleteFileCompleted, expected;
                do {
                    expected = seen;
                    seen = System.Threading.Interlocked.CompareExchange(ref deleteFileCompleted, (DeleteFileCompletedEventHandler)System.Delegate.Combine(expected, value), expected);
                } while (!object.ReferenceEquals(seen, expected));
            }
            remove {
                DeleteFileCompletedEventHandler seen = deleteFileCompleted, expected;
                do {
                    expected = seen;
                    seen = System.Threading.Interlocked.CompareExchange(ref deleteFileCompleted, (DeleteFileCompletedEventHandler)System.Delegate.Remove(expected, value), expected);
                } while (!object.ReferenceEquals(seen, expected));
            }
        }
        /// <remarks/>
        public event UpdateLocalSwapDatastoreCompletedEventHandler UpdateLocalSwapDatastoreCompleted {
            add {
                UpdateLocalSwapDatastoreCompletedEventHandler seen = updateLocalSwapDatastoreCompleted, expected;
                do {
                    expected = seen;
                    seen = System.Threading.Interlocked.CompareExchange(ref updateLocalSwapDatastoreCompleted, (UpdateLocalSwapDatastoreCompletedEventHandler)System.Delegate.Combine(expected, value), expected);
                } while (!object.ReferenceEquals(seen, expected));
            }
            remove {
                UpdateLocalSwapDatastoreCompletedEventHandler seen = updateLocalSwapDatastoreCompleted, expected;
                do {
                    expected = seen;
                    seen = System.Threading.Interlocked.CompareExchange(ref updateLocalSwapDatastoreCompleted, (UpdateLocalSwapDatastoreCompletedEventHandler)System.Delegate.Remove(expected, value), expected);
                } while (!object.ReferenceEquals(seen, expected));
            }
        }
        /// <remarks/>
        public event QueryAvailableDisksForVmfsCompletedEventHandler QueryAvailableDisksForVmfsCompleted {
            add {
                QueryAvailableDisksForVmfsCompletedEventHandler seen = queryAvailableDisksForVmfsCompleted, expected;
                do {
                    expected = seen;
                    seen = System.Threading.Interlocked.CompareExchange(ref queryAvailableDisksForVmfsCompleted, (QueryAvailableDisksForVmfsCompletedEventHandler)System.Delegate.Combine(expected, value), expected);
                } while (!object.ReferenceEquals(seen, expected));
            }
            remove {
                QueryAvailableDisksForVmfsCompletedEventHandler seen = queryAvailableDisksForVmfsCompleted, expected;
                do {
                    expected = seen;
                    seen = System.Threading.Interlocked.CompareExchange(ref queryAvailableDisksForVmfsCompleted, (QueryAvailableDisksForVmfsCompletedEventHandler)System.Delegate.Remove(expected, value), expected);
                } while (!object.ReferenceEquals(seen, expected));
            }
        }
        /// <remarks/>
        public event QueryVmfsDatastoreCreateOptionsCompletedEventHandler QueryVmfsDatastoreCreateOptionsCompleted {
            add {
                QueryVmfsDatastoreCreateOptionsCompletedEventHandler seen = queryVmfsDatastoreCreateOptionsCompleted, expected;
                do {
                    expected = seen;
                    seen = System.Threading.Interlocked.CompareExchange(ref queryVmfsDatastoreCreateOptionsCompleted, (QueryVmfsDatastoreCreateOptionsCompletedEventHandler)System.Delegate.Combine(expected, value), expected);
                } while (!object.ReferenceEquals(seen, expected));
            }
            remove {
                QueryVmfsDatastoreCreateOptionsCompletedEventHandler seen = queryVmfsDatastoreCreateOptionsCompleted, expected;
                do {
                    expected = seen;
                    seen = System.Threading.Interlocked.CompareExchange(ref queryVmfsDatastoreCreateOptionsCompleted, (QueryVmfsDatastoreCreateOptionsCompletedEventHandler)System.Delegate.Remove(expected, value), expected);
                } while (!object.ReferenceEquals(seen, expected));
            }
        }
        /// <remarks/>
        public event CreateVmfsDatastoreCompletedEventHandler CreateVmfsDatastoreCompleted {
            add {
                CreateVmfsDatastoreCompletedEventHandler seen = createVmfsDatastoreCompleted, expected;
                do {
                    expected = seen;
                    seen = System.Threading.Interlocked.CompareExchange(ref createVmfsDatastoreCompleted, (CreateVmfsDatastoreCompletedEventHandler)System.Delegate.Combine(expected, value), expected);
                } while (!object.ReferenceEquals(seen, expected));
            }
            remove {
                CreateVmfsDatastoreCompletedEventHandler seen = createVmfsDatastoreCompleted, expected;
                do {
                    expected = seen;
                    seen = System.Threading.Interlocked.CompareExchange(ref createVmfsDatastoreCompleted, (CreateVmfsDatastoreCompletedEventHandler)System.Delegate.Remove(expected, value), expected);
                } while (!object.ReferenceEquals(seen, expected));
            }
        }
        /// <remarks/>
        public event QueryVmfsDatastoreExtendOptionsCompletedEventHandler QueryVmfsDatastoreExtendOptionsCompleted {
            add {
                QueryVmfsDatastoreExtendOptionsCompletedEventHandler seen = queryVmfsDatastoreExtendOptionsCompleted, expected;
                do {
                    expected = seen;
                    seen = System.Threading.Interlocked.CompareExchange(ref queryVmfsDatastoreExtendOptionsCompleted, (QueryVmfsDatastoreExtendOptionsCompletedEventHandler)System.Delegate.Combine(expected, value), expected);
                } while (!object.ReferenceEquals(seen, expected));
            }
            remove {
                QueryVmfsDatastoreExtendOptionsCompletedEventHandler seen = queryVmfsDatastoreExtendOptionsCompleted, expected;
                do {
                    expected = seen;
                    seen = System.Threading.Interlocked.CompareExchange(ref queryVmfsDatastoreExtendOptionsCompleted, (QueryVmfsDatastoreExtendOptionsCompletedEventHandler)System.Delegate.Remove(expected, value), expected);
                } while (!object.ReferenceEquals(seen, expected));
            }
        }
        /// <remarks/>
        public event QueryVmfsDatastoreExpandOptionsCompletedEventHandler QueryVmfsDatastoreExpandOptionsCompleted {
            add {
                QueryVmfsDatastoreExpandOptionsCompletedEventHandler seen = queryVmfsDatastoreExpandOptionsCompleted, expected;
                do {
                    expected = seen;
                    seen = System.Threading.Interlocked.CompareExchange(ref queryVmfsDatastoreExpandOptionsCompleted, (QueryVmfsDatastoreExpandOptionsCompletedEventHandler)System.Delegate.Combine(expected, value), expected);
                } while (!object.ReferenceEquals(seen, expected));
            }
            remove {
                QueryVmfsDatastoreExpandOptionsCompletedEventHandler seen = queryVmfsDatastoreExpandOptionsCompleted, expected;
                do {
                    expected = seen;
                    seen = System.Threading.Interlocked.CompareExchange(ref queryVmfsDatastoreExpandOptionsCompleted, (QueryVmfsDatastoreExpandOptionsCompletedEventHandler)System.Delegate.Remove(expected, value), expected);
                } while (!object.ReferenceEquals(seen, expected));
            }
        }
        /// <remarks/>
        public event ExtendVmfsDatastoreCompletedEventHandler ExtendVmfsDatastoreCompleted {
            add {
                ExtendVmfsDatastoreCompletedEventHandler seen = extendVmfsDatastoreCompleted, expected;
                do {
                    expected = seen;
                    seen = System.Threading.Interlocked.CompareExchange(ref extendVmfsDatastoreCompleted, (ExtendVmfsDatastoreCompletedEventHandler)System.Delegate.Combine(expected, value), expected);
                } while (!object.ReferenceEquals(seen, expected));
            }
            remove {
                ExtendVmfsDatastoreCompletedEventHandler seen = extendVmfsDatastoreCompleted, expected;
                do {
                    expected = seen;
                    seen = System.Threading.Interlocked.CompareExchange(ref extendVmfsDatastoreCompleted, (ExtendVmfsDatastoreCompletedEventHandler)System.Delegate.Remove(expected, value), expected);
                } while (!object.ReferenceEquals(seen, expected));
            }
        }
        /// <remarks/>
        public event ExpandVmfsDatastoreCompletedEventHandler ExpandVmfsDatastoreCompleted {
            add {
                ExpandVmfsDatastoreCompletedEventHandler seen = expandVmfsDatastoreCompleted, expected;
                do {
                    expected = seen;
                    seen = System.Threading.Interlocked.CompareExchange(ref expandVmfsDatastoreCompleted, (ExpandVmfsDatastoreCompletedEventHandler)System.Delegate.Combine(expected, value), expected);
                } while (!object.ReferenceEquals(seen, expected));
            }
            remove {
                ExpandVmfsDatastoreCompletedEventHandler seen = expandVmfsDatastoreCompleted, expected;
                do {
                    expected = seen;
                    seen = System.Threading.Interlocked.CompareExchange(ref expandVmfsDatastoreCompleted, (ExpandVmfsDatastoreCompletedEventHandler)System.Delegate.Remove(expected, value), expected);
                } while (!object.ReferenceEquals(seen, expected));
            }
        }
        /// <remarks/>
        public event CreateNasDatastoreCompletedEventHandler CreateNasDatastoreCompleted {
            add {
                CreateNasDatastoreCompletedEventHandler seen = createNasDatastoreCompleted, expected;
                do {
                    expected = seen;
                    seen = System.Threading.Interlocked.CompareExchange(ref createNasDatastoreCompleted, (CreateNasDatastoreCompletedEventHandler)System.Delegate.Combine(expected, value), expected);
                } while (!object.ReferenceEquals(seen, expected));
            }
            remove {
                CreateNasDatastoreCompletedEventHandler seen = createNasDatastoreCompleted, expected;
                do {
                    expected = seen;
                    seen = System.Threading.Interlocked.CompareExchange(ref createNasDatastoreCompleted, (CreateNasDatastoreCompletedEventHandler)System.Delegate.Remove(expected, value), expected);
                } while (!object.ReferenceEquals(seen, expected));
            }
        }
        /// <remarks/>
        public event CreateLocalDatastoreCompletedEventHandler CreateLocalDatastoreCompleted {
            add {
                CreateLocalDatastoreCompletedEventHandler seen = createLocalDatastoreCompleted, expected;
                do {
                    expected = seen;
                    seen = System.Threading.Interlocked.CompareExchange(ref createLocalDatastoreCompleted, (CreateLocalDatastoreCompletedEventHandler)System.Delegate.Combine(expected, value), expected);
                } while (!object.ReferenceEquals(seen, expected));
            }
            remove {
                CreateLocalDatastoreCompletedEventHandler seen = createLocalDatastoreCompleted, expected;
                do {
                    expected = seen;
                    seen = System.Threading.Interlocked.CompareExchange(ref createLocalDatastoreCompleted, (CreateLocalDatastoreCompletedEventHandler)System.Delegate.Remove(expected, value), expected);
                } while (!object.ReferenceEquals(seen, expected));
            }
        }
        /// <remarks/>
        public event RemoveDatastoreCompletedEventHandler RemoveDatastoreCompleted {
            add {
                RemoveDatastoreCompletedEventHandler seen = removeDatastoreCompleted, expected;
                do {
                    expected = seen;
                    seen = System.Threading.Interlocked.CompareExchange(ref removeDatastoreCompleted, (RemoveDatastoreCompletedEventHandler)System.Delegate.Combine(expected, value), expected);
                } while (!object.ReferenceEquals(seen, expected));
            }
            remove {
                RemoveDatastoreCompletedEventHandler seen = removeDatastoreCompleted, expected;
                do {
                    expected = seen;
                    seen = System.Threading.Interlocked.CompareExchange(ref removeDatastoreCompleted, (RemoveDatastoreCompletedEventHandler)System.Delegate.Remove(expected, value), expected);
                } while (!object.ReferenceEquals(seen, expected));
            }
        }
        /// <remarks/>
        public event ConfigureDatastorePrincipalCompletedEventHandler ConfigureDatastorePrincipalCompleted {
            add {
                ConfigureDatastorePrincipalCompletedEventHandler seen = configureDatastorePrincipalCompleted, expected;
                do {
                    expected = seen;
                    seen = System.Threading.Interlocked.CompareExchange(ref configureDatastorePrincipalCompleted, (ConfigureDatastorePrincipalCompletedEventHandler)System.Delegate.Combine(expected, value), expected);
                } while (!object.ReferenceEquals(seen, expected));
            }
            remove {
                ConfigureDatastorePrincipalCompletedEventHandler seen = configureDatastorePrincipalCompleted, expected;
                do {
                    expected = seen;
                    seen = System.Threading.Interlocked.CompareExchange(ref configureDatastorePrincipalCompleted, (ConfigureDatastorePrincipalCompletedEventHandler)System.Delegate.Remove(expected, value), expected);
                } while (!object.ReferenceEquals(seen, expected));
            }
        }
        /// <remarks/>
        public event QueryUnresolvedVmfsVolumesCompletedEventHandler QueryUnresolvedVmfsVolumesCompleted {
            add {
                QueryUnresolvedVmfsVolumesCompletedEventHandler seen = queryUnresolvedVmfsVolumesCompleted, expected;
                do {
                    expected = seen;
                    seen = System.Threading.Interlocked.CompareExchange(ref queryUnresolvedVmfsVolumesCompleted, (QueryUnresolvedVmfsVolumesCompletedEventHandler)System.Delegate.Combine(expected, value), expected);
                } while (!object.ReferenceEquals(seen, expected));
            }
            remove {
                QueryUnresolvedVmfsVolumesCompletedEventHandler seen = queryUnresolvedVmfsVolumesCompleted, expected;
                do {
                    expected = seen;
                    seen = System.Threading.Interlocked.CompareExchange(ref queryUnresolvedVmfsVolumesCompleted, (QueryUnresolvedVmfsVolumesCompletedEventHandler)System.Delegate.Remove(expected, value), expected);
                } while (!object.ReferenceEquals(seen, expected));
            }
        }
        /// <remarks/>
        public event ResignatureUnresolvedVmfsVolume_TaskCompletedEventHandler ResignatureUnresolvedVmfsVolume_TaskCompleted {
            add {
                ResignatureUnresolvedVmfsVolume_TaskCompletedEventHandler seen = resignatureUnresolvedVmfsVolume_TaskCompleted, expected;
                do {
                    expected = seen;
                    seen = System.Threading.Interlocked.CompareExchange(ref resignatureUnresolvedVmfsVolume_TaskCompleted, (ResignatureUnresolvedVmfsVolume_TaskCompletedEventHandler)System.Delegate.Combine(expected, value), expected);
                } while (!object.ReferenceEquals(seen, expected));
            }
            remove {
                ResignatureUnresolvedVmfsVolume_TaskCompletedEventHandler seen = resignatureUnresolvedVmfsVolume_TaskCompleted, expected;
                do {
                    expected = seen;
                    seen = System.Threading.Interlocked.CompareExchange(ref resignatureUnresolvedVmfsVolume_TaskCompleted, (ResignatureUnresolvedVmfsVolume_TaskCompletedEventHandler)System.Delegate.Remove(expected, value), expected);
                } while (!object.ReferenceEquals(seen, expected));
            }
        }
        /// <remarks/>
        public event UpdateDateTimeConfigCompletedEventHandler UpdateDateTimeConfigCompleted {
            add {
                UpdateDateTimeConfigCompletedEventHandler seen = updateDateTimeConfigCompleted, expected;
                do {
                    expected = seen;
                    seen = System.Threading.Interlocked.CompareExchange(ref updateDateTimeConfigCompleted, (UpdateDateTimeConfigCompletedEventHandler)System.Delegate.Combine(expected, value), expected);
                } while (!object.ReferenceEquals(seen, expected));
            }
            remove {
                UpdateDateTimeConfigCompletedEventHandler seen = updateDateTimeConfigCompleted, expected;
                do {
                    expected = seen;
                    seen = System.Threading.Interlocked.CompareExchange(ref updateDateTimeConfigCompleted, (UpdateDateTimeConfigCompletedEventHandler)System.Delegate.Remove(expected, value), expected);
                } while (!object.ReferenceEquals(seen, expected));
            }
        }
        /// <remarks/>
        public event QueryAvailableTimeZonesCompletedEventHandler QueryAvailableTimeZonesCompleted {
            add {
                QueryAvailableTimeZonesCompletedEventHandler seen = queryAvailableTimeZonesCompleted, expected;
                do {
                    expected = seen;
                    seen = System.Threading.Interlocked.CompareExchange(ref queryAvailableTimeZonesCompleted, (QueryAvailableTimeZonesCompletedEventHandler)System.Delegate.Combine(expected, value), expected);
                } while (!object.ReferenceEquals(seen, expected));
            }
            remove {
                QueryAvailableTimeZonesCompletedEventHandler seen = queryAvailableTimeZonesCompleted, expected;
                do {
                    expected = seen;
                    seen = System.Threading.Interlocked.CompareExchange(ref queryAvailableTimeZonesCompleted, (QueryAvailableTimeZonesCompletedEventHandler)System.Delegate.Remove(expected, value), expected);
                } while (!object.ReferenceEquals(seen, expected));
            }
        }
        /// <remarks/>
        public event QueryDateTimeCompletedEventHandler QueryDateTimeCompleted {
            add {
                QueryDateTimeCompletedEventHandler seen = queryDateTimeCompleted, expected;
                do {
                    expected = seen;
                    seen = System.Threading.Interlocked.CompareExchange(ref queryDateTimeCompleted, (QueryDateTimeCompletedEventHandler)System.Delegate.Combine(expected, value), expected);
                } while (!object.ReferenceEquals(seen, expected));
            }
            remove {
                QueryDateTimeCompletedEventHandler seen = queryDateTimeCompleted, expected;
                do {
                    expected = seen;
                    seen = System.Threading.Interlocked.CompareExchange(ref queryDateTimeCompleted, (QueryDateTimeCompletedEventHandler)System.Delegate.Remove(expected, value), expected);
                } while (!object.ReferenceEquals(seen, expected));
            }
        }
        /// <remarks/>
        public event UpdateDateTimeCompletedEventHandler UpdateDateTimeCompleted {
            add {
                UpdateDateTimeCompletedEventHandler seen = updateDateTimeCompleted, expected;
                do {
                    expected = seen;
                    seen = System.Threading.Interlocked.CompareExchange(ref updateDateTimeCompleted, (UpdateDateTimeCompletedEventHandler)System.Delegate.Combine(expected, value), expected);
                } while (!object.ReferenceEquals(seen, expected));
            }
            remove {
                UpdateDateTimeCompletedEventHandler seen = updateDateTimeCompleted, expected;
                do {
                    expected = seen;
                    seen = System.Threading.Interlocked.CompareExchange(ref updateDateTimeCompleted, (UpdateDateTimeCompletedEventHandler)System.Delegate.Remove(expected, value), expected);
                } while (!object.ReferenceEquals(seen, expected));
            }
        }
        /// <remarks/>
        public event RefreshDateTimeSystemCompletedEventHandler RefreshDateTimeSystemCompleted {
            add {
                RefreshDateTimeSystemCompletedEventHandler seen = refreshDateTimeSystemCompleted, expected;
                do {
                    expected = seen;
                    seen = System.Threading.Interlocked.CompareExchange(ref refreshDateTimeSystemCompleted, (RefreshDateTimeSystemCompletedEventHandler)System.Delegate.Combine(expected, value), expected);
                } while (!object.ReferenceEquals(seen, expected));
            }
            remove {
                RefreshDateTimeSystemCompletedEventHandler seen = refreshDateTimeSystemCompleted, expected;
                do {
                    expected = seen;
                    seen = System.Threading.Interlocked.CompareExchange(ref refreshDateTimeSystemCompleted, (RefreshDateTimeSystemCompletedEventHandler)System.Delegate.Remove(expected, value), expected);
                } while (!object.ReferenceEquals(seen, expected));
            }
        }
    }
}
