Imports System.Xml
Imports HeroClass

''' <summary>
''' The typed DataSets read the XML that the server answers with (the set's GetXml, nested by relation) and keep
''' the relation order that the forms reach by index: PatientRx walks an Rx to its items and an item to its sig
''' through CdsDataSet.RelationshipIndex.
''' </summary>
Public Class DataSetTests

    <Fact>
    Public Sub CdsDataSetReadsServerXmlAndWalksRxRelationsByIndex()
        Dim objXml As New XmlDocument
        objXml.LoadXml("<CdsDataSet><Patient><PatientId>7</PatientId>" &
            "<Rx><RxId>1</RxId><PatientId>7</PatientId><RxNo><RxId>1</RxId><Identifier>R1</Identifier></RxNo>" &
            "<RxItem><RxItemId>11</RxItemId><RxId>1</RxId><Quantity>30</Quantity><Sig><RxItemId>11</RxItemId><Code>BID</Code></Sig></RxItem></Rx>" &
            "<Rx><RxId>2</RxId><PatientId>7</PatientId><RxRoleName><RxId>2</RxId><LastName>Lee</LastName></RxRoleName>" &
            "<RxItem><RxItemId>12</RxItemId><RxId>2</RxId><Quantity>60</Quantity><DrugGeneric><RxItemId>12</RxItemId><Description>Amoxicillin</Description></DrugGeneric></RxItem></Rx>" &
            "</Patient></CdsDataSet>")
        Dim objDataSet As New CdsDataSet
        objDataSet.EnforceConstraints = False
        objDataSet.ReadXml(New XmlNodeReader(objXml))

        Dim objItemRelation As System.Data.DataRelation = objDataSet.Rxs.ChildRelations(CdsDataSet.RelationshipIndex.RxItem)
        Dim objItem As CdsDataSet.RxItem = CType(objDataSet.Rxs(0).GetChildRows(objItemRelation)(0), CdsDataSet.RxItem)
        Assert.Equal(30, objItem.Quantity)
        Dim objSig As CdsDataSet.Sig = CType(objItem.GetChildRows(objDataSet.RxItems.ChildRelations(CdsDataSet.RelationshipIndex.Sig))(0), CdsDataSet.Sig)
        Assert.Equal("BID", objSig.Code)

        objItem = CType(objDataSet.Rxs(1).GetChildRows(objItemRelation)(0), CdsDataSet.RxItem)
        Assert.Equal(60, objItem.Quantity)
        Dim objGeneric As CdsDataSet.DrugGeneric = CType(objItem.GetChildRows(objDataSet.RxItems.ChildRelations(CdsDataSet.RelationshipIndex.DrugGeneric))(0), CdsDataSet.DrugGeneric)
        Assert.Equal("Amoxicillin", objGeneric.Description)
        Dim objRoleName As CdsDataSet.RxRoleName = CType(objDataSet.Rxs(1).GetChildRows(objDataSet.Rxs.ChildRelations(CdsDataSet.RelationshipIndex.RxRole))(0), CdsDataSet.RxRoleName)
        Assert.Equal("Lee", objRoleName.LastName)
    End Sub

End Class
