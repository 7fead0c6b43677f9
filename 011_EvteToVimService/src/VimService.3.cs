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
                DisableHyperThreadingCompletedEventHandler seen = mq, expected;
                do {
                    expected = seen;
                    seen = System.Threading.Interlocked.CompareExchange(ref mq, (DisableHyperThreadingCompletedEventHandler)System.Delegate.Combine(expected, value), expected);
                } while (!object.ReferenceEquals(seen, expected));
            }
            remove {
                DisableHyperThreadingCompletedEventHandler seen = mq, expected;
                do {
                    expected = seen;
                    seen = System.Threading.Interlocked.CompareExchange(ref mq, (DisableHyperThreadingCompletedEventHandler)System.Delegate.Remove(expected, value), expected);
                } while (!object.ReferenceEquals(seen, expected));
            }
        }
        /// <remarks/>
        public event SearchDatastore_TaskCompletedEventHandler SearchDatastore_TaskCompleted {
            add {
                SearchDatastore_TaskCompletedEventHandler seen = mr, expected;
                do {
                    expected = seen;
                    seen = System.Threading.Interlocked.CompareExchange(ref mr, (SearchDatastore_TaskCompletedEventHandler)System.Delegate.Combine(expected, value), expected);
                } while (!object.ReferenceEquals(seen, expected));
            }
            remove {
                SearchDatastore_TaskCompletedEventHandler seen = mr, expected;
                do {
                    expected = seen;
                    seen = System.Threading.Interlocked.CompareExchange(ref mr, (SearchDatastore_TaskCompletedEventHandler)System.Delegate.Remove(expected, value), expected);
                } while (!object.ReferenceEquals(seen, expected));
            }
        }
        /// <remarks/>
        public event SearchDatastoreSubFolders_TaskCompletedEventHandler SearchDatastoreSubFolders_TaskCompleted {
            add {
                SearchDatastoreSubFolders_TaskCompletedEventHandler seen = ms, expected;
                do {
                    expected = seen;
                    seen = System.Threading.Interlocked.CompareExchange(ref ms, (SearchDatastoreSubFolders_TaskCompletedEventHandler)System.Delegate.Combine(expected, value), expected);
                } while (!object.ReferenceEquals(seen, expected));
            }
            remove {
                SearchDatastoreSubFolders_TaskCompletedEventHandler seen = ms, expected;
                do {
                    expected = seen;
                    seen = System.Threading.Interlocked.CompareExchange(ref ms, (SearchDatastoreSubFolders_TaskCompletedEventHandler)System.Delegate.Remove(expected, value), expected);
                } while (!object.ReferenceEquals(seen, expected));
            }
        }
        /// <remarks/>
        public event DeleteFileCompletedEventHandler DeleteFileCompleted {
            add {
                DeleteFileCompletedEventHandler seen = mt, expected;
                do {
                    expected = seen;
                    seen = System.Threading.Interlocked.CompareExchange(ref mt, (DeleteFileCompletedEventHandler)System.Delegate.Combine(expected, value), expected);
                } while (!object.ReferenceEquals(seen, expected));
            }
            remove {
                DeleteFileCompletedEventHandler seen = mt, expected;
                do {
                    expected = seen;
                    seen = System.Threading.Interlocked.CompareExchange(ref mt, (DeleteFileCompletedEventHandler)System.Delegate.Remove(expected, value), expected);
                } while (!object.ReferenceEquals(seen, expected));
            }
        }
        /// <remarks/>
        public event UpdateLocalSwapDatastoreCompletedEventHandler UpdateLocalSwapDatastoreCompleted {
            add {
                UpdateLocalSwapDatastoreCompletedEventHandler seen = mu, expected;
                do {
                    expected = seen;
                    seen = System.Threading.Interlocked.CompareExchange(ref mu, (UpdateLocalSwapDatastoreCompletedEventHandler)System.Delegate.Combine(expected, value), expected);
                } while (!object.ReferenceEquals(seen, expected));
            }
            remove {
                UpdateLocalSwapDatastoreCompletedEventHandler seen = mu, expected;
                do {
                    expected = seen;
                    seen = System.Threading.Interlocked.CompareExchange(ref mu, (UpdateLocalSwapDatastoreCompletedEventHandler)System.Delegate.Remove(expected, value), expected);
                } while (!object.ReferenceEquals(seen, expected));
            }
        }
        /// <remarks/>
        public event QueryAvailableDisksForVmfsCompletedEventHandler QueryAvailableDisksForVmfsCompleted {
            add {
                QueryAvailableDisksForVmfsCompletedEventHandler seen = mv, expected;
                do {
                    expected = seen;
                    seen = System.Threading.Interlocked.CompareExchange(ref mv, (QueryAvailableDisksForVmfsCompletedEventHandler)System.Delegate.Combine(expected, value), expected);
                } while (!object.ReferenceEquals(seen, expected));
            }
            remove {
                QueryAvailableDisksForVmfsCompletedEventHandler seen = mv, expected;
                do {
                    expected = seen;
                    seen = System.Threading.Interlocked.CompareExchange(ref mv, (QueryAvailableDisksForVmfsCompletedEventHandler)System.Delegate.Remove(expected, value), expected);
                } while (!object.ReferenceEquals(seen, expected));
            }
        }
        /// <remarks/>
        public event QueryVmfsDatastoreCreateOptionsCompletedEventHandler QueryVmfsDatastoreCreateOptionsCompleted {
            add {
                QueryVmfsDatastoreCreateOptionsCompletedEventHandler seen = mw, expected;
                do {
                    expected = seen;
                    seen = System.Threading.Interlocked.CompareExchange(ref mw, (QueryVmfsDatastoreCreateOptionsCompletedEventHandler)System.Delegate.Combine(expected, value), expected);
                } while (!object.ReferenceEquals(seen, expected));
            }
            remove {
                QueryVmfsDatastoreCreateOptionsCompletedEventHandler seen = mw, expected;
                do {
                    expected = seen;
                    seen = System.Threading.Interlocked.CompareExchange(ref mw, (QueryVmfsDatastoreCreateOptionsCompletedEventHandler)System.Delegate.Remove(expected, value), expected);
                } while (!object.ReferenceEquals(seen, expected));
            }
        }
        /// <remarks/>
        public event CreateVmfsDatastoreCompletedEventHandler CreateVmfsDatastoreCompleted {
            add {
                CreateVmfsDatastoreCompletedEventHandler seen = mx, expected;
                do {
                    expected = seen;
                    seen = System.Threading.Interlocked.CompareExchange(ref mx, (CreateVmfsDatastoreCompletedEventHandler)System.Delegate.Combine(expected, value), expected);
                } while (!object.ReferenceEquals(seen, expected));
            }
            remove {
                CreateVmfsDatastoreCompletedEventHandler seen = mx, expected;
                do {
                    expected = seen;
                    seen = System.Threading.Interlocked.CompareExchange(ref mx, (CreateVmfsDatastoreCompletedEventHandler)System.Delegate.Remove(expected, value), expected);
                } while (!object.ReferenceEquals(seen, expected));
            }
        }
        /// <remarks/>
        public event QueryVmfsDatastoreExtendOptionsCompletedEventHandler QueryVmfsDatastoreExtendOptionsCompleted {
            add {
                QueryVmfsDatastoreExtendOptionsCompletedEventHandler seen = my, expected;
                do {
                    expected = seen;
                    seen = System.Threading.Interlocked.CompareExchange(ref my, (QueryVmfsDatastoreExtendOptionsCompletedEventHandler)System.Delegate.Combine(expected, value), expected);
                } while (!object.ReferenceEquals(seen, expected));
            }
            remove {
                QueryVmfsDatastoreExtendOptionsCompletedEventHandler seen = my, expected;
                do {
                    expected = seen;
                    seen = System.Threading.Interlocked.CompareExchange(ref my, (QueryVmfsDatastoreExtendOptionsCompletedEventHandler)System.Delegate.Remove(expected, value), expected);
                } while (!object.ReferenceEquals(seen, expected));
            }
        }
        /// <remarks/>
        public event QueryVmfsDatastoreExpandOptionsCompletedEventHandler QueryVmfsDatastoreExpandOptionsCompleted {
            add {
                QueryVmfsDatastoreExpandOptionsCompletedEventHandler seen = mz, expected;
                do {
                    expected = seen;
                    seen = System.Threading.Interlocked.CompareExchange(ref mz, (QueryVmfsDatastoreExpandOptionsCompletedEventHandler)System.Delegate.Combine(expected, value), expected);
                } while (!object.ReferenceEquals(seen, expected));
            }
            remove {
                QueryVmfsDatastoreExpandOptionsCompletedEventHandler seen = mz, expected;
                do {
                    expected = seen;
                    seen = System.Threading.Interlocked.CompareExchange(ref mz, (QueryVmfsDatastoreExpandOptionsCompletedEventHandler)System.Delegate.Remove(expected, value), expected);
                } while (!object.ReferenceEquals(seen, expected));
            }
        }
        /// <remarks/>
        public event ExtendVmfsDatastoreCompletedEventHandler ExtendVmfsDatastoreCompleted {
            add {
                ExtendVmfsDatastoreCompletedEventHandler seen = na, expected;
                do {
                    expected = seen;
                    seen = System.Threading.Interlocked.CompareExchange(ref na, (ExtendVmfsDatastoreCompletedEventHandler)System.Delegate.Combine(expected, value), expected);
                } while (!object.ReferenceEquals(seen, expected));
            }
            remove {
                ExtendVmfsDatastoreCompletedEventHandler seen = na, expected;
                do {
                    expected = seen;
                    seen = System.Threading.Interlocked.CompareExchange(ref na, (ExtendVmfsDatastoreCompletedEventHandler)System.Delegate.Remove(expected, value), expected);
                } while (!object.ReferenceEquals(seen, expected));
            }
        }
        /// <remarks/>
        public event ExpandVmfsDatastoreCompletedEventHandler ExpandVmfsDatastoreCompleted {
            add {
                ExpandVmfsDatastoreCompletedEventHandler seen = nb, expected;
                do {
                    expected = seen;
                    seen = System.Threading.Interlocked.CompareExchange(ref nb, (ExpandVmfsDatastoreCompletedEventHandler)System.Delegate.Combine(expected, value), expected);
                } while (!object.ReferenceEquals(seen, expected));
            }
            remove {
                ExpandVmfsDatastoreCompletedEventHandler seen = nb, expected;
                do {
                    expected = seen;
                    seen = System.Threading.Interlocked.CompareExchange(ref nb, (ExpandVmfsDatastoreCompletedEventHandler)System.Delegate.Remove(expected, value), expected);
                } while (!object.ReferenceEquals(seen, expected));
            }
        }
        /// <remarks/>
        public event CreateNasDatastoreCompletedEventHandler CreateNasDatastoreCompleted {
            add {
                CreateNasDatastoreCompletedEventHandler seen = nc, expected;
                do {
                    expected = seen;
                    seen = System.Threading.Interlocked.CompareExchange(ref nc, (CreateNasDatastoreCompletedEventHandler)System.Delegate.Combine(expected, value), expected);
                } while (!object.ReferenceEquals(seen, expected));
            }
            remove {
                CreateNasDatastoreCompletedEventHandler seen = nc, expected;
                do {
                    expected = seen;
                    seen = System.Threading.Interlocked.CompareExchange(ref nc, (CreateNasDatastoreCompletedEventHandler)System.Delegate.Remove(expected, value), expected);
                } while (!object.ReferenceEquals(seen, expected));
            }
        }
        /// <remarks/>
        public event CreateLocalDatastoreCompletedEventHandler CreateLocalDatastoreCompleted {
            add {
                CreateLocalDatastoreCompletedEventHandler seen = nd, expected;
                do {
                    expected = seen;
                    seen = System.Threading.Interlocked.CompareExchange(ref nd, (CreateLocalDatastoreCompletedEventHandler)System.Delegate.Combine(expected, value), expected);
                } while (!object.ReferenceEquals(seen, expected));
            }
            remove {
                CreateLocalDatastoreCompletedEventHandler seen = nd, expected;
                do {
                    expected = seen;
                    seen = System.Threading.Interlocked.CompareExchange(ref nd, (CreateLocalDatastoreCompletedEventHandler)System.Delegate.Remove(expected, value), expected);
                } while (!object.ReferenceEquals(seen, expected));
            }
        }
        /// <remarks/>
        public event RemoveDatastoreCompletedEventHandler RemoveDatastoreCompleted {
            add {
                RemoveDatastoreCompletedEventHandler seen = ne, expected;
                do {
                    expected = seen;
                    seen = System.Threading.Interlocked.CompareExchange(ref ne, (RemoveDatastoreCompletedEventHandler)System.Delegate.Combine(expected, value), expected);
                } while (!object.ReferenceEquals(seen, expected));
            }
            remove {
                RemoveDatastoreCompletedEventHandler seen = ne, expected;
                do {
                    expected = seen;
                    seen = System.Threading.Interlocked.CompareExchange(ref ne, (RemoveDatastoreCompletedEventHandler)System.Delegate.Remove(expected, value), expected);
                } while (!object.ReferenceEquals(seen, expected));
            }
        }
        /// <remarks/>
        public event ConfigureDatastorePrincipalCompletedEventHandler ConfigureDatastorePrincipalCompleted {
            add {
                ConfigureDatastorePrincipalCompletedEventHandler seen = nf, expected;
                do {
                    expected = seen;
                    seen = System.Threading.Interlocked.CompareExchange(ref nf, (ConfigureDatastorePrincipalCompletedEventHandler)System.Delegate.Combine(expected, value), expected);
                } while (!object.ReferenceEquals(seen, expected));
            }
            remove {
                ConfigureDatastorePrincipalCompletedEventHandler seen = nf, expected;
                do {
                    expected = seen;
                    seen = System.Threading.Interlocked.CompareExchange(ref nf, (ConfigureDatastorePrincipalCompletedEventHandler)System.Delegate.Remove(expected, value), expected);
                } while (!object.ReferenceEquals(seen, expected));
            }
        }
        /// <remarks/>
        public event QueryUnresolvedVmfsVolumesCompletedEventHandler QueryUnresolvedVmfsVolumesCompleted {
            add {
                QueryUnresolvedVmfsVolumesCompletedEventHandler seen = ng, expected;
                do {
                    expected = seen;
                    seen = System.Threading.Interlocked.CompareExchange(ref ng, (QueryUnresolvedVmfsVolumesCompletedEventHandler)System.Delegate.Combine(expected, value), expected);
                } while (!object.ReferenceEquals(seen, expected));
            }
            remove {
                QueryUnresolvedVmfsVolumesCompletedEventHandler seen = ng, expected;
                do {
                    expected = seen;
                    seen = System.Threading.Interlocked.CompareExchange(ref ng, (QueryUnresolvedVmfsVolumesCompletedEventHandler)System.Delegate.Remove(expected, value), expected);
                } while (!object.ReferenceEquals(seen, expected));
            }
        }
        /// <remarks/>
        public event ResignatureUnresolvedVmfsVolume_TaskCompletedEventHandler ResignatureUnresolvedVmfsVolume_TaskCompleted {
            add {
                ResignatureUnresolvedVmfsVolume_TaskCompletedEventHandler seen = nh, expected;
                do {
                    expected = seen;
                    seen = System.Threading.Interlocked.CompareExchange(ref nh, (ResignatureUnresolvedVmfsVolume_TaskCompletedEventHandler)System.Delegate.Combine(expected, value), expected);
                } while (!object.ReferenceEquals(seen, expected));
            }
            remove {
                ResignatureUnresolvedVmfsVolume_TaskCompletedEventHandler seen = nh, expected;
                do {
                    expected = seen;
                    seen = System.Threading.Interlocked.CompareExchange(ref nh, (ResignatureUnresolvedVmfsVolume_TaskCompletedEventHandler)System.Delegate.Remove(expected, value), expected);
                } while (!object.ReferenceEquals(seen, expected));
            }
        }
        /// <remarks/>
        public event UpdateDateTimeConfigCompletedEventHandler UpdateDateTimeConfigCompleted {
            add {
                UpdateDateTimeConfigCompletedEventHandler seen = ni, expected;
                do {
                    expected = seen;
                    seen = System.Threading.Interlocked.CompareExchange(ref ni, (UpdateDateTimeConfigCompletedEventHandler)System.Delegate.Combine(expected, value), expected);
                } while (!object.ReferenceEquals(seen, expected));
            }
            remove {
                UpdateDateTimeConfigCompletedEventHandler seen = ni, expected;
                do {
                    expected = seen;
                    seen = System.Threading.Interlocked.CompareExchange(ref ni, (UpdateDateTimeConfigCompletedEventHandler)System.Delegate.Remove(expected, value), expected);
                } while (!object.ReferenceEquals(seen, expected));
            }
        }
        /// <remarks/>
        public event QueryAvailableTimeZonesCompletedEventHandler QueryAvailableTimeZonesCompleted {
            add {
                QueryAvailableTimeZonesCompletedEventHandler seen = nj, expected;
                do {
                    expected = seen;
                    seen = System.Threading.Interlocked.CompareExchange(ref nj, (QueryAvailableTimeZonesCompletedEventHandler)System.Delegate.Combine(expected, value), expected);
                } while (!object.ReferenceEquals(seen, expected));
            }
            remove {
                QueryAvailableTimeZonesCompletedEventHandler seen = nj, expected;
                do {
                    expected = seen;
                    seen = System.Threading.Interlocked.CompareExchange(ref nj, (QueryAvailableTimeZonesCompletedEventHandler)System.Delegate.Remove(expected, value), expected);
                } while (!object.ReferenceEquals(seen, expected));
            }
        }
        /// <remarks/>
        public event QueryDateTimeCompletedEventHandler QueryDateTimeCompleted {
            add {
                QueryDateTimeCompletedEventHandler seen = nk, expected;
                do {
                    expected = seen;
                    seen = System.Threading.Interlocked.CompareExchange(ref nk, (QueryDateTimeCompletedEventHandler)System.Delegate.Combine(expected, value), expected);
                } while (!object.ReferenceEquals(seen, expected));
            }
            remove {
                QueryDateTimeCompletedEventHandler seen = nk, expected;
                do {
                    expected = seen;
                    seen = System.Threading.Interlocked.CompareExchange(ref nk, (QueryDateTimeCompletedEventHandler)System.Delegate.Remove(expected, value), expected);
                } while (!object.ReferenceEquals(seen, expected));
            }
        }
        /// <remarks/>
        public event UpdateDateTimeCompletedEventHandler UpdateDateTimeCompleted {
            add {
                UpdateDateTimeCompletedEventHandler seen = nl, expected;
                do {
                    expected = seen;
                    seen = System.Threading.Interlocked.CompareExchange(ref nl, (UpdateDateTimeCompletedEventHandler)System.Delegate.Combine(expected, value), expected);
                } while (!object.ReferenceEquals(seen, expected));
            }
            remove {
                UpdateDateTimeCompletedEventHandler seen = nl, expected;
                do {
                    expected = seen;
                    seen = System.Threading.Interlocked.CompareExchange(ref nl, (UpdateDateTimeCompletedEventHandler)System.Delegate.Remove(expected, value), expected);
                } while (!object.ReferenceEquals(seen, expected));
            }
        }
        /// <remarks/>
        public event RefreshDateTimeSystemCompletedEventHandler RefreshDateTimeSystemCompleted {
            add {
                RefreshDateTimeSystemCompletedEventHandler seen = nm, expected;
                do {
                    expected = seen;
                    seen = System.Threading.Interlocked.CompareExchange(ref nm, (RefreshDateTimeSystemCompletedEventHandler)System.Delegate.Combine(expected, value), expected);
                } while (!object.ReferenceEquals(seen, expected));
            }
            remove {
                RefreshDateTimeSystemCompletedEventHandler seen = nm, expected;
                do {
                    expected = seen;
                    seen = System.Threading.Interlocked.CompareExchange(ref nm, (RefreshDateTimeSystemCompletedEventHandler)System.Delegate.Remove(expected, value), expected);
                } while (!object.ReferenceEquals(seen, expected));
            }
        }
    }
}
