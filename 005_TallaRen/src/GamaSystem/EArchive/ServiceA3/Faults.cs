namespace GamaSystem.EArchive.ServiceA3
{
    // The fault details that IEArchive's FaultContract attributes name.

    [System.Runtime.Serialization.DataContractAttribute(Name="EArchiveException", Namespace="http://schemas.datacontract.org/2004/07/GamaSystem.EArchive.ServiceA3")]
    public partial class EArchiveException
    {
    }

    [System.Runtime.Serialization.DataContractAttribute(Name="EArchiveSecurityException", Namespace="http://schemas.datacontract.org/2004/07/GamaSystem.EArchive.ServiceA3")]
    public partial class EArchiveSecurityException
    {
    }

    [System.Runtime.Serialization.DataContractAttribute(Name="EArchiveFunctionalityException", Namespace="http://schemas.datacontract.org/2004/07/GamaSystem.EArchive.ServiceA3")]
    public partial class EArchiveFunctionalityException
    {
    }

    [System.Runtime.Serialization.DataContractAttribute(Name="EArchiveUnknownException", Namespace="http://schemas.datacontract.org/2004/07/GamaSystem.EArchive.ServiceA3")]
    public partial class EArchiveUnknownException
    {
    }

    [System.Runtime.Serialization.DataContractAttribute(Name="EArchiveStorageUnavailableException", Namespace="http://schemas.datacontract.org/2004/07/GamaSystem.EArchive.ServiceA3")]
    public partial class EArchiveStorageUnavailableException
    {
    }

    [System.Runtime.Serialization.DataContractAttribute(Name="EArchivePipelineUnavailableException", Namespace="http://schemas.datacontract.org/2004/07/GamaSystem.EArchive.ServiceA3")]
    public partial class EArchivePipelineUnavailableException
    {
    }

    [System.Runtime.Serialization.DataContractAttribute(Name="EArchiveMetadataException", Namespace="http://schemas.datacontract.org/2004/07/GamaSystem.EArchive.ServiceA3")]
    public partial class EArchiveMetadataException
    {
    }

    [System.Runtime.Serialization.DataContractAttribute(Name="EArchiveSchemaUnavailableException", Namespace="http://schemas.datacontract.org/2004/07/GamaSystem.EArchive.ServiceA3")]
    public partial class EArchiveSchemaUnavailableException
    {
    }
}
