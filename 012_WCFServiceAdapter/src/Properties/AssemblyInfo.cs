using System.Reflection;

// ServerDALClient.GetWCFVersion builds the service version from Major, Minor and Revision of this
// assembly: 1.2.0.1 is "10201", the service folder /SUpload_V10201 that clsSensorDBManager names
// as its default WCF path.
[assembly: AssemblyVersion("1.2.0.1")]
