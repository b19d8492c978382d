Namespace My.Resources

    <HideModuleName()>
    Friend Module Resources

        Friend ReadOnly ResourceManager As New System.Resources.ResourceManager("GSTPatch.Resources", GetType(Resources).Assembly)

        Friend ReadOnly Property C1_C1Zip_2() As Byte()
            Get
                Return ResourceManager.GetObject("C1_C1Zip_2")
            End Get
        End Property

        Friend ReadOnly Property GSTPatchEditLotRates() As Byte()
            Get
                Return ResourceManager.GetObject("GSTPatchEditLotRates")
            End Get
        End Property

    End Module

End Namespace
