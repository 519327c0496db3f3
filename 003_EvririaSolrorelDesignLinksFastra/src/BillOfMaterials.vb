#Region " TransferList "


#End Region

#Region " Portal "


#End Region

#Region " Rail "


#End Region

#Region " RailSleeve "


#End Region

#Region " Restraint "


#End Region
