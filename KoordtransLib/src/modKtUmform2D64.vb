Partial Module modKtUmform2D64


End Module
