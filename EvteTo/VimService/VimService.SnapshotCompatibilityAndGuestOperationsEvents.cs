using System;
using System.Web.Services;
using System.Diagnostics;
using System.Web.Services.Protocols;
using System.Xml.Serialization;
using System.ComponentModel;

namespace EvteTo.VimService {
    
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Web.Services.WebServiceBindingAttribute(Name="VimBinding", Namespace="urn:vim25")]
    [System.Xml.Serialization.XmlIncludeAttribute(typeof(PropertyFilterUpdate[]))]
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
    [System.Xml.Serialization.XmlIncludeAttribute(typeof(ObjectContent[]))]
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
    [System.Xml.Serialization.XmlIncludeAttribute(typeof(MissingObject[]))]
    [System.Xml.Serialization.XmlSerializerAssemblyAttribute(AssemblyName="VimService2010_25.XmlSerializers")]
    public partial class VimService : System.Web.Services.Protocols.SoapHttpClientProtocol {
        
        private CreateListViewCompletedEventHandler createListViewCompleted;
        
        private CreateListViewFromViewCompletedEventHandler createListViewFromViewCompleted;
        
        private RevertToSnapshot_TaskCompletedEventHandler revertToSnapshot_TaskCompleted;
        
        private RemoveSnapshot_TaskCompletedEventHandler removeSnapshot_TaskCompleted;
        
        private RenameSnapshotCompletedEventHandler renameSnapshotCompleted;
        
        private CheckCompatibility_TaskCompletedEventHandler checkCompatibility_TaskCompleted;
        
        private QueryVMotionCompatibilityEx_TaskCompletedEventHandler queryVMotionCompatibilityEx_TaskCompleted;
        
        private CheckMigrate_TaskCompletedEventHandler checkMigrate_TaskCompleted;
        
        private CheckRelocate_TaskCompletedEventHandler checkRelocate_TaskCompleted;
        
        private ValidateCredentialsInGuestCompletedEventHandler validateCredentialsInGuestCompleted;
        
        private AcquireCredentialsInGuestCompletedEventHandler acquireCredentialsInGuestCompleted;
        
        private ReleaseCredentialsInGuestCompletedEventHandler releaseCredentialsInGuestCompleted;
        
        private MakeDirectoryInGuestCompletedEventHandler makeDirectoryInGuestCompleted;
        
        private DeleteFileInGuestCompletedEventHandler deleteFileInGuestCompleted;
        
        private DeleteDirectoryInGuestCompletedEventHandler deleteDirectoryInGuestCompleted;
        
        private MoveDirectoryInGuestCompletedEventHandler moveDirectoryInGuestCompleted;
        
        private MoveFileInGuestCompletedEventHandler moveFileInGuestCompleted;
        
        private CreateTemporaryFileInGuestCompletedEventHandler createTemporaryFileInGuestCompleted;
        
        private CreateTemporaryDirectoryInGuestCompletedEventHandler createTemporaryDirectoryInGuestCompleted;
        
        private ListFilesInGuestCompletedEventHandler listFilesInGuestCompleted;
        
        private ChangeFileAttributesInGuestCompletedEventHandler changeFileAttributesInGuestCompleted;
        
        private InitiateFileTransferFromGuestCompletedEventHandler initiateFileTransferFromGuestCompleted;
        
        private InitiateFileTransferToGuestCompletedEventHandler initiateFileTransferToGuestCompleted;
        
        private StartProgramInGuestCompletedEventHandler startProgramInGuestCompleted;
        
        public event CreateListViewCompletedEventHandler CreateListViewCompleted {
            add {
                CreateListViewCompletedEventHandler handler = this.createListViewCompleted;
                CreateListViewCompletedEventHandler handler2;
                do {
                    handler2 = handler;
                    CreateListViewCompletedEventHandler handler3 = ((CreateListViewCompletedEventHandler)(System.Delegate.Combine(handler2, value)));
                    handler = System.Threading.Interlocked.CompareExchange(ref this.createListViewCompleted, handler3, handler2);
                } while (((object)handler != (object)handler2));
            }
            remove {
                CreateListViewCompletedEventHandler handler = this.createListViewCompleted;
                CreateListViewCompletedEventHandler handler2;
                do {
                    handler2 = handler;
                    CreateListViewCompletedEventHandler handler3 = ((CreateListViewCompletedEventHandler)(System.Delegate.Remove(handler2, value)));
                    handler = System.Threading.Interlocked.CompareExchange(ref this.createListViewCompleted, handler3, handler2);
                } while (((object)handler != (object)handler2));
            }
        }
        
        public event CreateListViewFromViewCompletedEventHandler CreateListViewFromViewCompleted {
            add {
                CreateListViewFromViewCompletedEventHandler handler = this.createListViewFromViewCompleted;
                CreateListViewFromViewCompletedEventHandler handler2;
                do {
                    handler2 = handler;
                    CreateListViewFromViewCompletedEventHandler handler3 = ((CreateListViewFromViewCompletedEventHandler)(System.Delegate.Combine(handler2, value)));
                    handler = System.Threading.Interlocked.CompareExchange(ref this.createListViewFromViewCompleted, handler3, handler2);
                } while (((object)handler != (object)handler2));
            }
            remove {
                CreateListViewFromViewCompletedEventHandler handler = this.createListViewFromViewCompleted;
                CreateListViewFromViewCompletedEventHandler handler2;
                do {
                    handler2 = handler;
                    CreateListViewFromViewCompletedEventHandler handler3 = ((CreateListViewFromViewCompletedEventHandler)(System.Delegate.Remove(handler2, value)));
                    handler = System.Threading.Interlocked.CompareExchange(ref this.createListViewFromViewCompleted, handler3, handler2);
                } while (((object)handler != (object)handler2));
            }
        }
        
        public event RevertToSnapshot_TaskCompletedEventHandler RevertToSnapshot_TaskCompleted {
            add {
                RevertToSnapshot_TaskCompletedEventHandler handler = this.revertToSnapshot_TaskCompleted;
                RevertToSnapshot_TaskCompletedEventHandler handler2;
                do {
                    handler2 = handler;
                    RevertToSnapshot_TaskCompletedEventHandler handler3 = ((RevertToSnapshot_TaskCompletedEventHandler)(System.Delegate.Combine(handler2, value)));
                    handler = System.Threading.Interlocked.CompareExchange(ref this.revertToSnapshot_TaskCompleted, handler3, handler2);
                } while (((object)handler != (object)handler2));
            }
            remove {
                RevertToSnapshot_TaskCompletedEventHandler handler = this.revertToSnapshot_TaskCompleted;
                RevertToSnapshot_TaskCompletedEventHandler handler2;
                do {
                    handler2 = handler;
                    RevertToSnapshot_TaskCompletedEventHandler handler3 = ((RevertToSnapshot_TaskCompletedEventHandler)(System.Delegate.Remove(handler2, value)));
                    handler = System.Threading.Interlocked.CompareExchange(ref this.revertToSnapshot_TaskCompleted, handler3, handler2);
                } while (((object)handler != (object)handler2));
            }
        }
        
        public event RemoveSnapshot_TaskCompletedEventHandler RemoveSnapshot_TaskCompleted {
            add {
                RemoveSnapshot_TaskCompletedEventHandler handler = this.removeSnapshot_TaskCompleted;
                RemoveSnapshot_TaskCompletedEventHandler handler2;
                do {
                    handler2 = handler;
                    RemoveSnapshot_TaskCompletedEventHandler handler3 = ((RemoveSnapshot_TaskCompletedEventHandler)(System.Delegate.Combine(handler2, value)));
                    handler = System.Threading.Interlocked.CompareExchange(ref this.removeSnapshot_TaskCompleted, handler3, handler2);
                } while (((object)handler != (object)handler2));
            }
            remove {
                RemoveSnapshot_TaskCompletedEventHandler handler = this.removeSnapshot_TaskCompleted;
                RemoveSnapshot_TaskCompletedEventHandler handler2;
                do {
                    handler2 = handler;
                    RemoveSnapshot_TaskCompletedEventHandler handler3 = ((RemoveSnapshot_TaskCompletedEventHandler)(System.Delegate.Remove(handler2, value)));
                    handler = System.Threading.Interlocked.CompareExchange(ref this.removeSnapshot_TaskCompleted, handler3, handler2);
                } while (((object)handler != (object)handler2));
            }
        }
        
        public event RenameSnapshotCompletedEventHandler RenameSnapshotCompleted {
            add {
                RenameSnapshotCompletedEventHandler handler = this.renameSnapshotCompleted;
                RenameSnapshotCompletedEventHandler handler2;
                do {
                    handler2 = handler;
                    RenameSnapshotCompletedEventHandler handler3 = ((RenameSnapshotCompletedEventHandler)(System.Delegate.Combine(handler2, value)));
                    handler = System.Threading.Interlocked.CompareExchange(ref this.renameSnapshotCompleted, handler3, handler2);
                } while (((object)handler != (object)handler2));
            }
            remove {
                RenameSnapshotCompletedEventHandler handler = this.renameSnapshotCompleted;
                RenameSnapshotCompletedEventHandler handler2;
                do {
                    handler2 = handler;
                    RenameSnapshotCompletedEventHandler handler3 = ((RenameSnapshotCompletedEventHandler)(System.Delegate.Remove(handler2, value)));
                    handler = System.Threading.Interlocked.CompareExchange(ref this.renameSnapshotCompleted, handler3, handler2);
                } while (((object)handler != (object)handler2));
            }
        }
        
        public event CheckCompatibility_TaskCompletedEventHandler CheckCompatibility_TaskCompleted {
            add {
                CheckCompatibility_TaskCompletedEventHandler handler = this.checkCompatibility_TaskCompleted;
                CheckCompatibility_TaskCompletedEventHandler handler2;
                do {
                    handler2 = handler;
                    CheckCompatibility_TaskCompletedEventHandler handler3 = ((CheckCompatibility_TaskCompletedEventHandler)(System.Delegate.Combine(handler2, value)));
                    handler = System.Threading.Interlocked.CompareExchange(ref this.checkCompatibility_TaskCompleted, handler3, handler2);
                } while (((object)handler != (object)handler2));
            }
            remove {
                CheckCompatibility_TaskCompletedEventHandler handler = this.checkCompatibility_TaskCompleted;
                CheckCompatibility_TaskCompletedEventHandler handler2;
                do {
                    handler2 = handler;
                    CheckCompatibility_TaskCompletedEventHandler handler3 = ((CheckCompatibility_TaskCompletedEventHandler)(System.Delegate.Remove(handler2, value)));
                    handler = System.Threading.Interlocked.CompareExchange(ref this.checkCompatibility_TaskCompleted, handler3, handler2);
                } while (((object)handler != (object)handler2));
            }
        }
        
        public event QueryVMotionCompatibilityEx_TaskCompletedEventHandler QueryVMotionCompatibilityEx_TaskCompleted {
            add {
                QueryVMotionCompatibilityEx_TaskCompletedEventHandler handler = this.queryVMotionCompatibilityEx_TaskCompleted;
                QueryVMotionCompatibilityEx_TaskCompletedEventHandler handler2;
                do {
                    handler2 = handler;
                    QueryVMotionCompatibilityEx_TaskCompletedEventHandler handler3 = ((QueryVMotionCompatibilityEx_TaskCompletedEventHandler)(System.Delegate.Combine(handler2, value)));
                    handler = System.Threading.Interlocked.CompareExchange(ref this.queryVMotionCompatibilityEx_TaskCompleted, handler3, handler2);
                } while (((object)handler != (object)handler2));
            }
            remove {
                QueryVMotionCompatibilityEx_TaskCompletedEventHandler handler = this.queryVMotionCompatibilityEx_TaskCompleted;
                QueryVMotionCompatibilityEx_TaskCompletedEventHandler handler2;
                do {
                    handler2 = handler;
                    QueryVMotionCompatibilityEx_TaskCompletedEventHandler handler3 = ((QueryVMotionCompatibilityEx_TaskCompletedEventHandler)(System.Delegate.Remove(handler2, value)));
                    handler = System.Threading.Interlocked.CompareExchange(ref this.queryVMotionCompatibilityEx_TaskCompleted, handler3, handler2);
                } while (((object)handler != (object)handler2));
            }
        }
        
        public event CheckMigrate_TaskCompletedEventHandler CheckMigrate_TaskCompleted {
            add {
                CheckMigrate_TaskCompletedEventHandler handler = this.checkMigrate_TaskCompleted;
                CheckMigrate_TaskCompletedEventHandler handler2;
                do {
                    handler2 = handler;
                    CheckMigrate_TaskCompletedEventHandler handler3 = ((CheckMigrate_TaskCompletedEventHandler)(System.Delegate.Combine(handler2, value)));
                    handler = System.Threading.Interlocked.CompareExchange(ref this.checkMigrate_TaskCompleted, handler3, handler2);
                } while (((object)handler != (object)handler2));
            }
            remove {
                CheckMigrate_TaskCompletedEventHandler handler = this.checkMigrate_TaskCompleted;
                CheckMigrate_TaskCompletedEventHandler handler2;
                do {
                    handler2 = handler;
                    CheckMigrate_TaskCompletedEventHandler handler3 = ((CheckMigrate_TaskCompletedEventHandler)(System.Delegate.Remove(handler2, value)));
                    handler = System.Threading.Interlocked.CompareExchange(ref this.checkMigrate_TaskCompleted, handler3, handler2);
                } while (((object)handler != (object)handler2));
            }
        }
        
        public event CheckRelocate_TaskCompletedEventHandler CheckRelocate_TaskCompleted {
            add {
                CheckRelocate_TaskCompletedEventHandler handler = this.checkRelocate_TaskCompleted;
                CheckRelocate_TaskCompletedEventHandler handler2;
                do {
                    handler2 = handler;
                    CheckRelocate_TaskCompletedEventHandler handler3 = ((CheckRelocate_TaskCompletedEventHandler)(System.Delegate.Combine(handler2, value)));
                    handler = System.Threading.Interlocked.CompareExchange(ref this.checkRelocate_TaskCompleted, handler3, handler2);
                } while (((object)handler != (object)handler2));
            }
            remove {
                CheckRelocate_TaskCompletedEventHandler handler = this.checkRelocate_TaskCompleted;
                CheckRelocate_TaskCompletedEventHandler handler2;
                do {
                    handler2 = handler;
                    CheckRelocate_TaskCompletedEventHandler handler3 = ((CheckRelocate_TaskCompletedEventHandler)(System.Delegate.Remove(handler2, value)));
                    handler = System.Threading.Interlocked.CompareExchange(ref this.checkRelocate_TaskCompleted, handler3, handler2);
                } while (((object)handler != (object)handler2));
            }
        }
        
        public event ValidateCredentialsInGuestCompletedEventHandler ValidateCredentialsInGuestCompleted {
            add {
                ValidateCredentialsInGuestCompletedEventHandler handler = this.validateCredentialsInGuestCompleted;
                ValidateCredentialsInGuestCompletedEventHandler handler2;
                do {
                    handler2 = handler;
                    ValidateCredentialsInGuestCompletedEventHandler handler3 = ((ValidateCredentialsInGuestCompletedEventHandler)(System.Delegate.Combine(handler2, value)));
                    handler = System.Threading.Interlocked.CompareExchange(ref this.validateCredentialsInGuestCompleted, handler3, handler2);
                } while (((object)handler != (object)handler2));
            }
            remove {
                ValidateCredentialsInGuestCompletedEventHandler handler = this.validateCredentialsInGuestCompleted;
                ValidateCredentialsInGuestCompletedEventHandler handler2;
                do {
                    handler2 = handler;
                    ValidateCredentialsInGuestCompletedEventHandler handler3 = ((ValidateCredentialsInGuestCompletedEventHandler)(System.Delegate.Remove(handler2, value)));
                    handler = System.Threading.Interlocked.CompareExchange(ref this.validateCredentialsInGuestCompleted, handler3, handler2);
                } while (((object)handler != (object)handler2));
            }
        }
        
        public event AcquireCredentialsInGuestCompletedEventHandler AcquireCredentialsInGuestCompleted {
            add {
                AcquireCredentialsInGuestCompletedEventHandler handler = this.acquireCredentialsInGuestCompleted;
                AcquireCredentialsInGuestCompletedEventHandler handler2;
                do {
                    handler2 = handler;
                    AcquireCredentialsInGuestCompletedEventHandler handler3 = ((AcquireCredentialsInGuestCompletedEventHandler)(System.Delegate.Combine(handler2, value)));
                    handler = System.Threading.Interlocked.CompareExchange(ref this.acquireCredentialsInGuestCompleted, handler3, handler2);
                } while (((object)handler != (object)handler2));
            }
            remove {
                AcquireCredentialsInGuestCompletedEventHandler handler = this.acquireCredentialsInGuestCompleted;
                AcquireCredentialsInGuestCompletedEventHandler handler2;
                do {
                    handler2 = handler;
                    AcquireCredentialsInGuestCompletedEventHandler handler3 = ((AcquireCredentialsInGuestCompletedEventHandler)(System.Delegate.Remove(handler2, value)));
                    handler = System.Threading.Interlocked.CompareExchange(ref this.acquireCredentialsInGuestCompleted, handler3, handler2);
                } while (((object)handler != (object)handler2));
            }
        }
        
        public event ReleaseCredentialsInGuestCompletedEventHandler ReleaseCredentialsInGuestCompleted {
            add {
                ReleaseCredentialsInGuestCompletedEventHandler handler = this.releaseCredentialsInGuestCompleted;
                ReleaseCredentialsInGuestCompletedEventHandler handler2;
                do {
                    handler2 = handler;
                    ReleaseCredentialsInGuestCompletedEventHandler handler3 = ((ReleaseCredentialsInGuestCompletedEventHandler)(System.Delegate.Combine(handler2, value)));
                    handler = System.Threading.Interlocked.CompareExchange(ref this.releaseCredentialsInGuestCompleted, handler3, handler2);
                } while (((object)handler != (object)handler2));
            }
            remove {
                ReleaseCredentialsInGuestCompletedEventHandler handler = this.releaseCredentialsInGuestCompleted;
                ReleaseCredentialsInGuestCompletedEventHandler handler2;
                do {
                    handler2 = handler;
                    ReleaseCredentialsInGuestCompletedEventHandler handler3 = ((ReleaseCredentialsInGuestCompletedEventHandler)(System.Delegate.Remove(handler2, value)));
                    handler = System.Threading.Interlocked.CompareExchange(ref this.releaseCredentialsInGuestCompleted, handler3, handler2);
                } while (((object)handler != (object)handler2));
            }
        }
        
        public event MakeDirectoryInGuestCompletedEventHandler MakeDirectoryInGuestCompleted {
            add {
                MakeDirectoryInGuestCompletedEventHandler handler = this.makeDirectoryInGuestCompleted;
                MakeDirectoryInGuestCompletedEventHandler handler2;
                do {
                    handler2 = handler;
                    MakeDirectoryInGuestCompletedEventHandler handler3 = ((MakeDirectoryInGuestCompletedEventHandler)(System.Delegate.Combine(handler2, value)));
                    handler = System.Threading.Interlocked.CompareExchange(ref this.makeDirectoryInGuestCompleted, handler3, handler2);
                } while (((object)handler != (object)handler2));
            }
            remove {
                MakeDirectoryInGuestCompletedEventHandler handler = this.makeDirectoryInGuestCompleted;
                MakeDirectoryInGuestCompletedEventHandler handler2;
                do {
                    handler2 = handler;
                    MakeDirectoryInGuestCompletedEventHandler handler3 = ((MakeDirectoryInGuestCompletedEventHandler)(System.Delegate.Remove(handler2, value)));
                    handler = System.Threading.Interlocked.CompareExchange(ref this.makeDirectoryInGuestCompleted, handler3, handler2);
                } while (((object)handler != (object)handler2));
            }
        }
        
        public event DeleteFileInGuestCompletedEventHandler DeleteFileInGuestCompleted {
            add {
                DeleteFileInGuestCompletedEventHandler handler = this.deleteFileInGuestCompleted;
                DeleteFileInGuestCompletedEventHandler handler2;
                do {
                    handler2 = handler;
                    DeleteFileInGuestCompletedEventHandler handler3 = ((DeleteFileInGuestCompletedEventHandler)(System.Delegate.Combine(handler2, value)));
                    handler = System.Threading.Interlocked.CompareExchange(ref this.deleteFileInGuestCompleted, handler3, handler2);
                } while (((object)handler != (object)handler2));
            }
            remove {
                DeleteFileInGuestCompletedEventHandler handler = this.deleteFileInGuestCompleted;
                DeleteFileInGuestCompletedEventHandler handler2;
                do {
                    handler2 = handler;
                    DeleteFileInGuestCompletedEventHandler handler3 = ((DeleteFileInGuestCompletedEventHandler)(System.Delegate.Remove(handler2, value)));
                    handler = System.Threading.Interlocked.CompareExchange(ref this.deleteFileInGuestCompleted, handler3, handler2);
                } while (((object)handler != (object)handler2));
            }
        }
        
        public event DeleteDirectoryInGuestCompletedEventHandler DeleteDirectoryInGuestCompleted {
            add {
                DeleteDirectoryInGuestCompletedEventHandler handler = this.deleteDirectoryInGuestCompleted;
                DeleteDirectoryInGuestCompletedEventHandler handler2;
                do {
                    handler2 = handler;
                    DeleteDirectoryInGuestCompletedEventHandler handler3 = ((DeleteDirectoryInGuestCompletedEventHandler)(System.Delegate.Combine(handler2, value)));
                    handler = System.Threading.Interlocked.CompareExchange(ref this.deleteDirectoryInGuestCompleted, handler3, handler2);
                } while (((object)handler != (object)handler2));
            }
            remove {
                DeleteDirectoryInGuestCompletedEventHandler handler = this.deleteDirectoryInGuestCompleted;
                DeleteDirectoryInGuestCompletedEventHandler handler2;
                do {
                    handler2 = handler;
                    DeleteDirectoryInGuestCompletedEventHandler handler3 = ((DeleteDirectoryInGuestCompletedEventHandler)(System.Delegate.Remove(handler2, value)));
                    handler = System.Threading.Interlocked.CompareExchange(ref this.deleteDirectoryInGuestCompleted, handler3, handler2);
                } while (((object)handler != (object)handler2));
            }
        }
        
        public event MoveDirectoryInGuestCompletedEventHandler MoveDirectoryInGuestCompleted {
            add {
                MoveDirectoryInGuestCompletedEventHandler handler = this.moveDirectoryInGuestCompleted;
                MoveDirectoryInGuestCompletedEventHandler handler2;
                do {
                    handler2 = handler;
                    MoveDirectoryInGuestCompletedEventHandler handler3 = ((MoveDirectoryInGuestCompletedEventHandler)(System.Delegate.Combine(handler2, value)));
                    handler = System.Threading.Interlocked.CompareExchange(ref this.moveDirectoryInGuestCompleted, handler3, handler2);
                } while (((object)handler != (object)handler2));
            }
            remove {
                MoveDirectoryInGuestCompletedEventHandler handler = this.moveDirectoryInGuestCompleted;
                MoveDirectoryInGuestCompletedEventHandler handler2;
                do {
                    handler2 = handler;
                    MoveDirectoryInGuestCompletedEventHandler handler3 = ((MoveDirectoryInGuestCompletedEventHandler)(System.Delegate.Remove(handler2, value)));
                    handler = System.Threading.Interlocked.CompareExchange(ref this.moveDirectoryInGuestCompleted, handler3, handler2);
                } while (((object)handler != (object)handler2));
            }
        }
        
        public event MoveFileInGuestCompletedEventHandler MoveFileInGuestCompleted {
            add {
                MoveFileInGuestCompletedEventHandler handler = this.moveFileInGuestCompleted;
                MoveFileInGuestCompletedEventHandler handler2;
                do {
                    handler2 = handler;
                    MoveFileInGuestCompletedEventHandler handler3 = ((MoveFileInGuestCompletedEventHandler)(System.Delegate.Combine(handler2, value)));
                    handler = System.Threading.Interlocked.CompareExchange(ref this.moveFileInGuestCompleted, handler3, handler2);
                } while (((object)handler != (object)handler2));
            }
            remove {
                MoveFileInGuestCompletedEventHandler handler = this.moveFileInGuestCompleted;
                MoveFileInGuestCompletedEventHandler handler2;
                do {
                    handler2 = handler;
                    MoveFileInGuestCompletedEventHandler handler3 = ((MoveFileInGuestCompletedEventHandler)(System.Delegate.Remove(handler2, value)));
                    handler = System.Threading.Interlocked.CompareExchange(ref this.moveFileInGuestCompleted, handler3, handler2);
                } while (((object)handler != (object)handler2));
            }
        }
        
        public event CreateTemporaryFileInGuestCompletedEventHandler CreateTemporaryFileInGuestCompleted {
            add {
                CreateTemporaryFileInGuestCompletedEventHandler handler = this.createTemporaryFileInGuestCompleted;
                CreateTemporaryFileInGuestCompletedEventHandler handler2;
                do {
                    handler2 = handler;
                    CreateTemporaryFileInGuestCompletedEventHandler handler3 = ((CreateTemporaryFileInGuestCompletedEventHandler)(System.Delegate.Combine(handler2, value)));
                    handler = System.Threading.Interlocked.CompareExchange(ref this.createTemporaryFileInGuestCompleted, handler3, handler2);
                } while (((object)handler != (object)handler2));
            }
            remove {
                CreateTemporaryFileInGuestCompletedEventHandler handler = this.createTemporaryFileInGuestCompleted;
                CreateTemporaryFileInGuestCompletedEventHandler handler2;
                do {
                    handler2 = handler;
                    CreateTemporaryFileInGuestCompletedEventHandler handler3 = ((CreateTemporaryFileInGuestCompletedEventHandler)(System.Delegate.Remove(handler2, value)));
                    handler = System.Threading.Interlocked.CompareExchange(ref this.createTemporaryFileInGuestCompleted, handler3, handler2);
                } while (((object)handler != (object)handler2));
            }
        }
        
        public event CreateTemporaryDirectoryInGuestCompletedEventHandler CreateTemporaryDirectoryInGuestCompleted {
            add {
                CreateTemporaryDirectoryInGuestCompletedEventHandler handler = this.createTemporaryDirectoryInGuestCompleted;
                CreateTemporaryDirectoryInGuestCompletedEventHandler handler2;
                do {
                    handler2 = handler;
                    CreateTemporaryDirectoryInGuestCompletedEventHandler handler3 = ((CreateTemporaryDirectoryInGuestCompletedEventHandler)(System.Delegate.Combine(handler2, value)));
                    handler = System.Threading.Interlocked.CompareExchange(ref this.createTemporaryDirectoryInGuestCompleted, handler3, handler2);
                } while (((object)handler != (object)handler2));
            }
            remove {
                CreateTemporaryDirectoryInGuestCompletedEventHandler handler = this.createTemporaryDirectoryInGuestCompleted;
                CreateTemporaryDirectoryInGuestCompletedEventHandler handler2;
                do {
                    handler2 = handler;
                    CreateTemporaryDirectoryInGuestCompletedEventHandler handler3 = ((CreateTemporaryDirectoryInGuestCompletedEventHandler)(System.Delegate.Remove(handler2, value)));
                    handler = System.Threading.Interlocked.CompareExchange(ref this.createTemporaryDirectoryInGuestCompleted, handler3, handler2);
                } while (((object)handler != (object)handler2));
            }
        }
        
        public event ListFilesInGuestCompletedEventHandler ListFilesInGuestCompleted {
            add {
                ListFilesInGuestCompletedEventHandler handler = this.listFilesInGuestCompleted;
                ListFilesInGuestCompletedEventHandler handler2;
                do {
                    handler2 = handler;
                    ListFilesInGuestCompletedEventHandler handler3 = ((ListFilesInGuestCompletedEventHandler)(System.Delegate.Combine(handler2, value)));
                    handler = System.Threading.Interlocked.CompareExchange(ref this.listFilesInGuestCompleted, handler3, handler2);
                } while (((object)handler != (object)handler2));
            }
            remove {
                ListFilesInGuestCompletedEventHandler handler = this.listFilesInGuestCompleted;
                ListFilesInGuestCompletedEventHandler handler2;
                do {
                    handler2 = handler;
                    ListFilesInGuestCompletedEventHandler handler3 = ((ListFilesInGuestCompletedEventHandler)(System.Delegate.Remove(handler2, value)));
                    handler = System.Threading.Interlocked.CompareExchange(ref this.listFilesInGuestCompleted, handler3, handler2);
                } while (((object)handler != (object)handler2));
            }
        }
        
        public event ChangeFileAttributesInGuestCompletedEventHandler ChangeFileAttributesInGuestCompleted {
            add {
                ChangeFileAttributesInGuestCompletedEventHandler handler = this.changeFileAttributesInGuestCompleted;
                ChangeFileAttributesInGuestCompletedEventHandler handler2;
                do {
                    handler2 = handler;
                    ChangeFileAttributesInGuestCompletedEventHandler handler3 = ((ChangeFileAttributesInGuestCompletedEventHandler)(System.Delegate.Combine(handler2, value)));
                    handler = System.Threading.Interlocked.CompareExchange(ref this.changeFileAttributesInGuestCompleted, handler3, handler2);
                } while (((object)handler != (object)handler2));
            }
            remove {
                ChangeFileAttributesInGuestCompletedEventHandler handler = this.changeFileAttributesInGuestCompleted;
                ChangeFileAttributesInGuestCompletedEventHandler handler2;
                do {
                    handler2 = handler;
                    ChangeFileAttributesInGuestCompletedEventHandler handler3 = ((ChangeFileAttributesInGuestCompletedEventHandler)(System.Delegate.Remove(handler2, value)));
                    handler = System.Threading.Interlocked.CompareExchange(ref this.changeFileAttributesInGuestCompleted, handler3, handler2);
                } while (((object)handler != (object)handler2));
            }
        }
        
        public event InitiateFileTransferFromGuestCompletedEventHandler InitiateFileTransferFromGuestCompleted {
            add {
                InitiateFileTransferFromGuestCompletedEventHandler handler = this.initiateFileTransferFromGuestCompleted;
                InitiateFileTransferFromGuestCompletedEventHandler handler2;
                do {
                    handler2 = handler;
                    InitiateFileTransferFromGuestCompletedEventHandler handler3 = ((InitiateFileTransferFromGuestCompletedEventHandler)(System.Delegate.Combine(handler2, value)));
                    handler = System.Threading.Interlocked.CompareExchange(ref this.initiateFileTransferFromGuestCompleted, handler3, handler2);
                } while (((object)handler != (object)handler2));
            }
            remove {
                InitiateFileTransferFromGuestCompletedEventHandler handler = this.initiateFileTransferFromGuestCompleted;
                InitiateFileTransferFromGuestCompletedEventHandler handler2;
                do {
                    handler2 = handler;
                    InitiateFileTransferFromGuestCompletedEventHandler handler3 = ((InitiateFileTransferFromGuestCompletedEventHandler)(System.Delegate.Remove(handler2, value)));
                    handler = System.Threading.Interlocked.CompareExchange(ref this.initiateFileTransferFromGuestCompleted, handler3, handler2);
                } while (((object)handler != (object)handler2));
            }
        }
        
        public event InitiateFileTransferToGuestCompletedEventHandler InitiateFileTransferToGuestCompleted {
            add {
                InitiateFileTransferToGuestCompletedEventHandler handler = this.initiateFileTransferToGuestCompleted;
                InitiateFileTransferToGuestCompletedEventHandler handler2;
                do {
                    handler2 = handler;
                    InitiateFileTransferToGuestCompletedEventHandler handler3 = ((InitiateFileTransferToGuestCompletedEventHandler)(System.Delegate.Combine(handler2, value)));
                    handler = System.Threading.Interlocked.CompareExchange(ref this.initiateFileTransferToGuestCompleted, handler3, handler2);
                } while (((object)handler != (object)handler2));
            }
            remove {
                InitiateFileTransferToGuestCompletedEventHandler handler = this.initiateFileTransferToGuestCompleted;
                InitiateFileTransferToGuestCompletedEventHandler handler2;
                do {
                    handler2 = handler;
                    InitiateFileTransferToGuestCompletedEventHandler handler3 = ((InitiateFileTransferToGuestCompletedEventHandler)(System.Delegate.Remove(handler2, value)));
                    handler = System.Threading.Interlocked.CompareExchange(ref this.initiateFileTransferToGuestCompleted, handler3, handler2);
                } while (((object)handler != (object)handler2));
            }
        }
        
        public event StartProgramInGuestCompletedEventHandler StartProgramInGuestCompleted {
            add {
                StartProgramInGuestCompletedEventHandler handler = this.startProgramInGuestCompleted;
                StartProgramInGuestCompletedEventHandler handler2;
                do {
                    handler2 = handler;
                    StartProgramInGuestCompletedEventHandler handler3 = ((StartProgramInGuestCompletedEventHandler)(System.Delegate.Combine(handler2, value)));
                    handler = System.Threading.Interlocked.CompareExchange(ref this.startProgramInGuestCompleted, handler3, handler2);
                } while (((object)handler != (object)handler2));
            }
            remove {
                StartProgramInGuestCompletedEventHandler handler = this.startProgramInGuestCompleted;
                StartProgramInGuestCompletedEventHandler handler2;
                do {
                    handler2 = handler;
                    StartProgramInGuestCompletedEventHandler handler3 = ((StartProgramInGuestCompletedEventHandler)(System.Delegate.Remove(handler2, value)));
                    handler = System.Threading.Interlocked.CompareExchange(ref this.startProgramInGuestCompleted, handler3, handler2);
                } while (((object)handler != (object)handler2));
            }
        }
    }
}
