# Stand-in for the Windows FailoverClusters module, which these machines lack: the one command the
# sensor calls. Each folder under the path in the environment variable CLUSTER_VOLUMES is a cluster
# shared volume of this machine; its partition's size and free space are those of the file system
# the folder lies on.

function Get-ClusterSharedVolume {
    param([Parameter(Position = 0)][string]$Name)
    foreach ($folder in Get-ChildItem -Directory -LiteralPath $env:CLUSTER_VOLUMES) {
        if ($Name -and $folder.Name -ne $Name) { continue }
        $drive = [System.IO.DriveInfo]::new($folder.FullName)
        $partition = [pscustomobject]@{ Size = $drive.TotalSize; FreeSpace = $drive.AvailableFreeSpace }
        $info = [pscustomobject]@{ FriendlyVolumeName = $folder.FullName; Partition = $partition }
        [pscustomobject]@{ Name = $folder.Name; SharedVolumeInfo = $info }
    }
}

Export-ModuleMember -Function Get-ClusterSharedVolume
