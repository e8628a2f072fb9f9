' The library's resources. The hashed names stand for texts that the code keeps hidden: they exist
' only so that the code builds, hold no text, and a job that reaches one stops there.
Namespace My.Resources

    ''' <summary>
    ''' Lets callers write My.Resources followed by a property name without naming the module; Texto
    ''' below is a class, so its member must still be written as Texto.Terminado.
    ''' </summary>
    <Global.Microsoft.VisualBasic.HideModuleName()>
    Friend Module Resources
        ''' <summary>
        ''' Always throws InvalidOperationException, so its String result is never produced; the
        ''' getters only return its call. Reached from a listing that Program invokes, the exception
        ''' comes wrapped in TargetInvocationException, and Program prints this message and returns
        ''' 1.
        ''' </summary>
        Friend Function Oculto(ByVal nombre As String) As String
            Throw New InvalidOperationException("Hidden resource text " & nombre & " is not held in this build.")
        End Function

        ''' <summary>
        ''' Each getter passes its own property name to Oculto, so the message names the exact
        ''' resource that was read and a search for that name finds its getter here.
        ''' </summary>
        Friend ReadOnly Property c03229d597b1c7170107af7eb78b00ffd As String
            Get
                Return Oculto("c03229d597b1c7170107af7eb78b00ffd")
            End Get
        End Property
        Friend ReadOnly Property c037381627447ab63a5e8bafd2e81514a As String
            Get
                Return Oculto("c037381627447ab63a5e8bafd2e81514a")
            End Get
        End Property
        Friend ReadOnly Property c058978117e6417292edc3116ad02882 As String
            Get
                Return Oculto("c058978117e6417292edc3116ad02882")
            End Get
        End Property
        Friend ReadOnly Property c08a46c1fae197a0e9bd88e3e69b668e2 As String
            Get
                Return Oculto("c08a46c1fae197a0e9bd88e3e69b668e2")
            End Get
        End Property
        Friend ReadOnly Property c0b80d3a027c41809cf4a0abc25f0f63b As String
            Get
                Return Oculto("c0b80d3a027c41809cf4a0abc25f0f63b")
            End Get
        End Property
        Friend ReadOnly Property c0d81bcac0137833266a990c5f50c9a4b As String
            Get
                Return Oculto("c0d81bcac0137833266a990c5f50c9a4b")
            End Get
        End Property
        Friend ReadOnly Property c0e76bb7e2c085bc3bdc9dafc4047ecb1 As String
            Get
                Return Oculto("c0e76bb7e2c085bc3bdc9dafc4047ecb1")
            End Get
        End Property
        Friend ReadOnly Property c0fe3456a6eb3c8ccd01849c25db55bc2 As String
            Get
                Return Oculto("c0fe3456a6eb3c8ccd01849c25db55bc2")
            End Get
        End Property
        Friend ReadOnly Property c10551fe3d30b06476acd08d90ed93e72 As String
            Get
                Return Oculto("c10551fe3d30b06476acd08d90ed93e72")
            End Get
        End Property
        Friend ReadOnly Property c12af459c0c12620c4eda78e6a5bb0c5d As String
            Get
                Return Oculto("c12af459c0c12620c4eda78e6a5bb0c5d")
            End Get
        End Property
        Friend ReadOnly Property c13b36fafd64c013ce50e7e9403d1607a As String
            Get
                Return Oculto("c13b36fafd64c013ce50e7e9403d1607a")
            End Get
        End Property
        Friend ReadOnly Property c16569ac595276343207bf8f7292d41bb As String
            Get
                Return Oculto("c16569ac595276343207bf8f7292d41bb")
            End Get
        End Property
        Friend ReadOnly Property c19968d557250aacbd4138a05f3c7aee3 As String
            Get
                Return Oculto("c19968d557250aacbd4138a05f3c7aee3")
            End Get
        End Property
        Friend ReadOnly Property c1bbb20e7ff6fe0e5077872ac95d0ee39 As String
            Get
                Return Oculto("c1bbb20e7ff6fe0e5077872ac95d0ee39")
            End Get
        End Property
        Friend ReadOnly Property c1deeb5bb23ceb97f8035e915bec052ce As String
            Get
                Return Oculto("c1deeb5bb23ceb97f8035e915bec052ce")
            End Get
        End Property
        Friend ReadOnly Property c240a7c21f13ab66c4ea87f2c963b4c90 As String
            Get
                Return Oculto("c240a7c21f13ab66c4ea87f2c963b4c90")
            End Get
        End Property
        Friend ReadOnly Property c2a0936c354fe9b3d00d1408f2e060af7 As String
            Get
                Return Oculto("c2a0936c354fe9b3d00d1408f2e060af7")
            End Get
        End Property
        Friend ReadOnly Property c2ce857533772ca3e20d4e7c278838fac As String
            Get
                Return Oculto("c2ce857533772ca3e20d4e7c278838fac")
            End Get
        End Property
        Friend ReadOnly Property c2d8d9437d0102d00867e2b5b66476c3d As String
            Get
                Return Oculto("c2d8d9437d0102d00867e2b5b66476c3d")
            End Get
        End Property
        Friend ReadOnly Property c2e5a2afd5138c7589888e8cef8e8d7b0 As String
            Get
                Return Oculto("c2e5a2afd5138c7589888e8cef8e8d7b0")
            End Get
        End Property
        Friend ReadOnly Property c32bce73177cad3f45d8c308fab319175 As String
            Get
                Return Oculto("c32bce73177cad3f45d8c308fab319175")
            End Get
        End Property
        Friend ReadOnly Property c332d2a164943931ffdc32a169394dd97 As String
            Get
                Return Oculto("c332d2a164943931ffdc32a169394dd97")
            End Get
        End Property
        Friend ReadOnly Property c3569c7025d742657ae5f82824b789d2a As String
            Get
                Return Oculto("c3569c7025d742657ae5f82824b789d2a")
            End Get
        End Property
        Friend ReadOnly Property c372c2b9b3df4f92c27bb8a9e7a6ee19d As String
            Get
                Return Oculto("c372c2b9b3df4f92c27bb8a9e7a6ee19d")
            End Get
        End Property
        Friend ReadOnly Property c37be7818ab8d1c96d826766d76e462dc As String
            Get
                Return Oculto("c37be7818ab8d1c96d826766d76e462dc")
            End Get
        End Property
        Friend ReadOnly Property c38b7a6266e0a4f858d972c1bf1f4b022 As String
            Get
                Return Oculto("c38b7a6266e0a4f858d972c1bf1f4b022")
            End Get
        End Property
        Friend ReadOnly Property c3e78cb54713d6f31b804c7e86d339217 As String
            Get
                Return Oculto("c3e78cb54713d6f31b804c7e86d339217")
            End Get
        End Property
        Friend ReadOnly Property c3f7fad990819eb357ae4c8800aeeb3e3 As String
            Get
                Return Oculto("c3f7fad990819eb357ae4c8800aeeb3e3")
            End Get
        End Property
        Friend ReadOnly Property c40188096115b1ebce95c083bbb56360a As String
            Get
                Return Oculto("c40188096115b1ebce95c083bbb56360a")
            End Get
        End Property
        Friend ReadOnly Property c40aff61222b8b99ef38fa9dcf95275fe As String
            Get
                Return Oculto("c40aff61222b8b99ef38fa9dcf95275fe")
            End Get
        End Property
        Friend ReadOnly Property c41f7e92dd9ebee974fccae17d40e4c57 As String
            Get
                Return Oculto("c41f7e92dd9ebee974fccae17d40e4c57")
            End Get
        End Property
        Friend ReadOnly Property c43c4ebc3c2180d67f9e03267cab3262d As String
            Get
                Return Oculto("c43c4ebc3c2180d67f9e03267cab3262d")
            End Get
        End Property
        Friend ReadOnly Property c4fa51d84354c79d7d2dd11735e8acf5d As String
            Get
                Return Oculto("c4fa51d84354c79d7d2dd11735e8acf5d")
            End Get
        End Property
        Friend ReadOnly Property c56e3e5c623777f6f26ad5b2fa7c5152c As String
            Get
                Return Oculto("c56e3e5c623777f6f26ad5b2fa7c5152c")
            End Get
        End Property
        Friend ReadOnly Property c57b7740796eb4edeb03756a13c9650cd As String
            Get
                Return Oculto("c57b7740796eb4edeb03756a13c9650cd")
            End Get
        End Property
        Friend ReadOnly Property c597a0bb480dfb3d193fdd6afb9017e92 As String
            Get
                Return Oculto("c597a0bb480dfb3d193fdd6afb9017e92")
            End Get
        End Property
        Friend ReadOnly Property c599f607515a7bfce1175db10ab7a3fd3 As String
            Get
                Return Oculto("c599f607515a7bfce1175db10ab7a3fd3")
            End Get
        End Property
        Friend ReadOnly Property c5bbb325ece0442272353d343b5413f52 As String
            Get
                Return Oculto("c5bbb325ece0442272353d343b5413f52")
            End Get
        End Property
        Friend ReadOnly Property c5e5f088f4cba23f0ba93ee820f0021c2 As String
            Get
                Return Oculto("c5e5f088f4cba23f0ba93ee820f0021c2")
            End Get
        End Property
        Friend ReadOnly Property c646b73bf60536c7d19ed02cb3039c7b1 As String
            Get
                Return Oculto("c646b73bf60536c7d19ed02cb3039c7b1")
            End Get
        End Property
        Friend ReadOnly Property c648af983eef8cbca2a883b094973a3d7 As String
            Get
                Return Oculto("c648af983eef8cbca2a883b094973a3d7")
            End Get
        End Property
        Friend ReadOnly Property c649e6286ab9dd67fde1f1c6bb32e967a As String
            Get
                Return Oculto("c649e6286ab9dd67fde1f1c6bb32e967a")
            End Get
        End Property
        Friend ReadOnly Property c64fdf6c01357da43f1d0ea83f58e1d2e As String
            Get
                Return Oculto("c64fdf6c01357da43f1d0ea83f58e1d2e")
            End Get
        End Property
        Friend ReadOnly Property c66468be5cea48ee8f9dec65d2dcf5478 As String
            Get
                Return Oculto("c66468be5cea48ee8f9dec65d2dcf5478")
            End Get
        End Property
        Friend ReadOnly Property c67a7b1f99aeabee8cccec5c1f3faefd4 As String
            Get
                Return Oculto("c67a7b1f99aeabee8cccec5c1f3faefd4")
            End Get
        End Property
        Friend ReadOnly Property c68d1e81e04c0325b6c666322c2bfc4b4 As String
            Get
                Return Oculto("c68d1e81e04c0325b6c666322c2bfc4b4")
            End Get
        End Property
        Friend ReadOnly Property c6a3236d7aac663715d4d3a0d7dbfcfda As String
            Get
                Return Oculto("c6a3236d7aac663715d4d3a0d7dbfcfda")
            End Get
        End Property
        Friend ReadOnly Property c6b2de867c88962af84e90f1fa103b044 As String
            Get
                Return Oculto("c6b2de867c88962af84e90f1fa103b044")
            End Get
        End Property
        Friend ReadOnly Property c6c567bb7d2015b485d383f519e8fbd53 As String
            Get
                Return Oculto("c6c567bb7d2015b485d383f519e8fbd53")
            End Get
        End Property
        Friend ReadOnly Property c743dc6db12ce19003b081afeb9bd7f5e As String
            Get
                Return Oculto("c743dc6db12ce19003b081afeb9bd7f5e")
            End Get
        End Property
        Friend ReadOnly Property c79bf4e7da396cfefacf17ac27832a57b As String
            Get
                Return Oculto("c79bf4e7da396cfefacf17ac27832a57b")
            End Get
        End Property
        Friend ReadOnly Property c7d7eadb29d0b9e41985892323b881fd9 As String
            Get
                Return Oculto("c7d7eadb29d0b9e41985892323b881fd9")
            End Get
        End Property
        Friend ReadOnly Property c8249badb43a23fd386af4691608fa0d9 As String
            Get
                Return Oculto("c8249badb43a23fd386af4691608fa0d9")
            End Get
        End Property
        Friend ReadOnly Property c826a6181996d4f363e61f12e8e984ea0 As String
            Get
                Return Oculto("c826a6181996d4f363e61f12e8e984ea0")
            End Get
        End Property
        Friend ReadOnly Property c87b1aa2c022e9140f1eeaea2a8b94ca6 As String
            Get
                Return Oculto("c87b1aa2c022e9140f1eeaea2a8b94ca6")
            End Get
        End Property
        Friend ReadOnly Property c88eb46a053bbb5c1bd673cf6b3c2da19 As String
            Get
                Return Oculto("c88eb46a053bbb5c1bd673cf6b3c2da19")
            End Get
        End Property
        Friend ReadOnly Property c8b4c9faee892b3b1dda28051df45d558 As String
            Get
                Return Oculto("c8b4c9faee892b3b1dda28051df45d558")
            End Get
        End Property
        Friend ReadOnly Property c8bc4032ca8755c498c929fcd9ae97e34 As String
            Get
                Return Oculto("c8bc4032ca8755c498c929fcd9ae97e34")
            End Get
        End Property
        Friend ReadOnly Property c8c03b703d815dbc64d7305f5c3ecf483 As String
            Get
                Return Oculto("c8c03b703d815dbc64d7305f5c3ecf483")
            End Get
        End Property
        Friend ReadOnly Property c8da7d1dffcea4a24162469b4812a81ff As String
            Get
                Return Oculto("c8da7d1dffcea4a24162469b4812a81ff")
            End Get
        End Property
        Friend ReadOnly Property c8e7c1fe685fbfd7e4668298e9e80030a As String
            Get
                Return Oculto("c8e7c1fe685fbfd7e4668298e9e80030a")
            End Get
        End Property
        Friend ReadOnly Property c8ed38cdaef0fc8f3817f3fdc69e55abf As String
            Get
                Return Oculto("c8ed38cdaef0fc8f3817f3fdc69e55abf")
            End Get
        End Property
        Friend ReadOnly Property c90ac7ea194b18404c32a73534b74d98d As String
            Get
                Return Oculto("c90ac7ea194b18404c32a73534b74d98d")
            End Get
        End Property
        Friend ReadOnly Property c9995d67943e0bd92100bc2bf332ecc95 As String
            Get
                Return Oculto("c9995d67943e0bd92100bc2bf332ecc95")
            End Get
        End Property
        Friend ReadOnly Property c99ffc4bebad230fc891af0dd4f40b67b As String
            Get
                Return Oculto("c99ffc4bebad230fc891af0dd4f40b67b")
            End Get
        End Property
        Friend ReadOnly Property c9ad235dce7c543c3ff96c6a7343b3df5 As String
            Get
                Return Oculto("c9ad235dce7c543c3ff96c6a7343b3df5")
            End Get
        End Property
        Friend ReadOnly Property c9f8ad2f6e4adf7d49d0381aab4183063 As String
            Get
                Return Oculto("c9f8ad2f6e4adf7d49d0381aab4183063")
            End Get
        End Property
        Friend ReadOnly Property ca02cb7b5af2d8403874311ab514d5a44 As String
            Get
                Return Oculto("ca02cb7b5af2d8403874311ab514d5a44")
            End Get
        End Property
        Friend ReadOnly Property ca1b13828807a69d1e9071efc73206354 As String
            Get
                Return Oculto("ca1b13828807a69d1e9071efc73206354")
            End Get
        End Property
        Friend ReadOnly Property ca93fd532030f69e950dec0fabd87ad15 As String
            Get
                Return Oculto("ca93fd532030f69e950dec0fabd87ad15")
            End Get
        End Property
        Friend ReadOnly Property cae103139373997b20b937a52c58b5c3d As String
            Get
                Return Oculto("cae103139373997b20b937a52c58b5c3d")
            End Get
        End Property
        Friend ReadOnly Property cae610a9f12c70d6e06bbc21aa6b4dbb6 As String
            Get
                Return Oculto("cae610a9f12c70d6e06bbc21aa6b4dbb6")
            End Get
        End Property
        Friend ReadOnly Property cb267060fa8108560fd0c40d0e2d94bfe As String
            Get
                Return Oculto("cb267060fa8108560fd0c40d0e2d94bfe")
            End Get
        End Property
        Friend ReadOnly Property cb3d918ad9f2420d3dcb44eb6f1e71e3f As String
            Get
                Return Oculto("cb3d918ad9f2420d3dcb44eb6f1e71e3f")
            End Get
        End Property
        Friend ReadOnly Property cb7bcfe0fba52e22960ac002e47ae2d5a As String
            Get
                Return Oculto("cb7bcfe0fba52e22960ac002e47ae2d5a")
            End Get
        End Property
        Friend ReadOnly Property cb8ae0acbb2efdcb0b9c11bb65c4c6c01 As String
            Get
                Return Oculto("cb8ae0acbb2efdcb0b9c11bb65c4c6c01")
            End Get
        End Property
        Friend ReadOnly Property cbb643948cbc9c117fe972e91fbccd0f5 As String
            Get
                Return Oculto("cbb643948cbc9c117fe972e91fbccd0f5")
            End Get
        End Property
        Friend ReadOnly Property cc173fd10139e0e80a6291ff3ec0135cd As String
            Get
                Return Oculto("cc173fd10139e0e80a6291ff3ec0135cd")
            End Get
        End Property
        Friend ReadOnly Property cc3cf97a8fdad18e33122ce701cf1989d As String
            Get
                Return Oculto("cc3cf97a8fdad18e33122ce701cf1989d")
            End Get
        End Property
        Friend ReadOnly Property cc5ca32ef68bd9ed9b5ef3f1d45201a25 As String
            Get
                Return Oculto("cc5ca32ef68bd9ed9b5ef3f1d45201a25")
            End Get
        End Property
        Friend ReadOnly Property cccdc1eb238e82bbf41d7a48dc456772c As String
            Get
                Return Oculto("cccdc1eb238e82bbf41d7a48dc456772c")
            End Get
        End Property
        Friend ReadOnly Property ccdd3d154998938fe6d6b9a159aeb537f As String
            Get
                Return Oculto("ccdd3d154998938fe6d6b9a159aeb537f")
            End Get
        End Property
        Friend ReadOnly Property cd1dee77f2b3c2d2f58cf14e9b57dabd8 As String
            Get
                Return Oculto("cd1dee77f2b3c2d2f58cf14e9b57dabd8")
            End Get
        End Property
        Friend ReadOnly Property cd68248f02da2d0412ea8d8c88ef819e4 As String
            Get
                Return Oculto("cd68248f02da2d0412ea8d8c88ef819e4")
            End Get
        End Property
        Friend ReadOnly Property cd704c9071a42df46483409ec72d9a1f1 As String
            Get
                Return Oculto("cd704c9071a42df46483409ec72d9a1f1")
            End Get
        End Property
        Friend ReadOnly Property cd7b165f0bde6c73bd2353ce7e58e6866 As String
            Get
                Return Oculto("cd7b165f0bde6c73bd2353ce7e58e6866")
            End Get
        End Property
        Friend ReadOnly Property cd8fbc6c03ce2a79e90c2b342df3567b7 As String
            Get
                Return Oculto("cd8fbc6c03ce2a79e90c2b342df3567b7")
            End Get
        End Property
        Friend ReadOnly Property cda99693c720679d23a8908f60685c0e0 As String
            Get
                Return Oculto("cda99693c720679d23a8908f60685c0e0")
            End Get
        End Property
        Friend ReadOnly Property cdf87deff34a0cd0379e3ce8e1f40d594 As String
            Get
                Return Oculto("cdf87deff34a0cd0379e3ce8e1f40d594")
            End Get
        End Property
        Friend ReadOnly Property cdfda1dc431411442fe4eac56375cd8d3 As String
            Get
                Return Oculto("cdfda1dc431411442fe4eac56375cd8d3")
            End Get
        End Property
        Friend ReadOnly Property ce2a88eb172dfed898c8170497cc97a74 As String
            Get
                Return Oculto("ce2a88eb172dfed898c8170497cc97a74")
            End Get
        End Property
        Friend ReadOnly Property ce488d136b2981a7b5315439d1599570d As String
            Get
                Return Oculto("ce488d136b2981a7b5315439d1599570d")
            End Get
        End Property
        Friend ReadOnly Property ce9cb70ec99a471128c4cb71bd8145b99 As String
            Get
                Return Oculto("ce9cb70ec99a471128c4cb71bd8145b99")
            End Get
        End Property
        Friend ReadOnly Property ceb1598ce393c9dd8ecf6aa7ba9503c84 As String
            Get
                Return Oculto("ceb1598ce393c9dd8ecf6aa7ba9503c84")
            End Get
        End Property
        Friend ReadOnly Property ced88c31d41cbafcd5251435dd8e2ad18 As String
            Get
                Return Oculto("ced88c31d41cbafcd5251435dd8e2ad18")
            End Get
        End Property
        Friend ReadOnly Property cf0caf25c3ab03aaadf9422ae63fc1d63 As String
            Get
                Return Oculto("cf0caf25c3ab03aaadf9422ae63fc1d63")
            End Get
        End Property
        Friend ReadOnly Property cf50b6ab683219a566aa53e83db8f31a4 As String
            Get
                Return Oculto("cf50b6ab683219a566aa53e83db8f31a4")
            End Get
        End Property
        Friend ReadOnly Property cf6aaf970d3f502eef4c12640f46c40e2 As String
            Get
                Return Oculto("cf6aaf970d3f502eef4c12640f46c40e2")
            End Get
        End Property
        Friend ReadOnly Property cf8a46c55ef48b1e0f9c660462d78bea0 As String
            Get
                Return Oculto("cf8a46c55ef48b1e0f9c660462d78bea0")
            End Get
        End Property
        Friend ReadOnly Property cfc0779e80a64ec7475b187c253549ea2 As String
            Get
                Return Oculto("cfc0779e80a64ec7475b187c253549ea2")
            End Get
        End Property
        Friend ReadOnly Property cfc0a677e6e062f5cde133f68e4bd0589 As String
            Get
                Return Oculto("cfc0a677e6e062f5cde133f68e4bd0589")
            End Get
        End Property
        Friend ReadOnly Property cfc904ed035b58cd33ace4d244e578898 As String
            Get
                Return Oculto("cfc904ed035b58cd33ace4d244e578898")
            End Get
        End Property
        Friend ReadOnly Property cfe2087bf4c80b491c3d953633bb5d7b6 As String
            Get
                Return Oculto("cfe2087bf4c80b491c3d953633bb5d7b6")
            End Get
        End Property
        Friend ReadOnly Property cffe60a5aac192e42cebb1a006ccf5a1c As String
            Get
                Return Oculto("cffe60a5aac192e42cebb1a006ccf5a1c")
            End Get
        End Property
    End Module

    ''' <summary>
    ''' The message for this text carries the dotted name Texto.Terminado rather than a hashed name.
    ''' </summary>
    Friend Class Texto
        Friend Shared ReadOnly Property Terminado As String
            Get
                Return Oculto("Texto.Terminado")
            End Get
        End Property
    End Class

End Namespace
