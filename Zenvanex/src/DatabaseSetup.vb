Imports System
Imports Microsoft.VisualStudio.TestTools.UnitTesting
Imports Microsoft.VisualStudio.TeamSystem.Data.UnitTesting
''' <summary>
''' Setup class for deployment and pregeneration
''' </summary>
<TestClass()> _
Public Class DatabaseSetup
    ''' <summary>
    ''' Deploys the database project
    ''' </summary>
    ''' <remarks>
    ''' This method will be executed once for the test run before any 
    ''' tests are executed.
    ''' </remarks>
    <AssemblyInitialize()> _
    Public Shared Sub InitializeAssembly(ByVal ctx As TestContext)
        DatabaseTestClass.TestService.DeployDatabaseProject()
        DatabaseTestClass.TestService.GenerateData()

        ' NOTE: GenerateData() can be used to pre-generate data
        ' for performance optimization.
    End Sub
End Class
