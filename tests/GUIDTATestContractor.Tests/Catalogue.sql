-- The catalogue and contractor of Partner.sql's partner (tests/WebService.Tests) for the test client
-- 015: products PR1 (ticket, adult, standard price) and PR2 (merchandise), one gate, texts in English.
-- Run after Partner.sql: PGPASSWORD=g7 psql -h 127.0.0.1 -U g7 -d GDta -f tests/GUIDTATestContractor.Tests/Catalogue.sql
UPDATE TicketCatalogue SET Catalogue='<Catalog xmlns:xsd="http://www.w3.org/2001/XMLSchema" xmlns:xsi="http://www.w3.org/2001/XMLSchema-instance">
  <CatalogId xmlns="http://www.torvozo.com/contractor/dtaservice/v9_1/contractor">C1-K1</CatalogId>
  <Products xmlns="http://www.torvozo.com/contractor/dtaservice/v9_1/contractor">
    <Product xsi:type="TicketProduct" xmlns="http://www.torvozo.com/contractor/dtaservice/v9_1/catalog">
      <Id>PR1</Id>
      <Name>
        <LocalizedText xmlns="http://www.torvozo.com/contractor/dtaservice/v9_1/common">
          <LanguageCode>en</LanguageCode>
          <Text>Day pass</Text>
        </LocalizedText>
      </Name>
      <IsAdditionalProductOnly>false</IsAdditionalProductOnly>
      <AutomaticReceipt>false</AutomaticReceipt>
      <ConsumerCategoryIds>
        <CategoryId xmlns="http://www.torvozo.com/contractor/dtaservice/v9_1/common">AD</CategoryId>
      </ConsumerCategoryIds>
      <PriceCategoryIds>
        <CategoryId xmlns="http://www.torvozo.com/contractor/dtaservice/v9_1/common">STD</CategoryId>
      </PriceCategoryIds>
      <ContactRequired>false</ContactRequired>
      <PhotoRequired>no</PhotoRequired>
      <DepotPossible>false</DepotPossible>
      <PredatingPossible>false</PredatingPossible>
    </Product>
    <Product xsi:type="MerchandizeProduct" xmlns="http://www.torvozo.com/contractor/dtaservice/v9_1/catalog">
      <Id>PR2</Id>
      <Name>
        <LocalizedText xmlns="http://www.torvozo.com/contractor/dtaservice/v9_1/common">
          <LanguageCode>en</LanguageCode>
          <Text>Key card</Text>
        </LocalizedText>
      </Name>
      <IsAdditionalProductOnly>false</IsAdditionalProductOnly>
      <AutomaticReceipt>false</AutomaticReceipt>
      <ContactRequired>false</ContactRequired>
    </Product>
  </Products>
  <ConsumerCategories xmlns="http://www.torvozo.com/contractor/dtaservice/v9_1/contractor">
    <Category xsi:type="ConsumerCategory" xmlns="http://www.torvozo.com/contractor/dtaservice/v9_1/common">
      <Id>AD</Id>
      <Name>
        <LocalizedText>
          <LanguageCode>en</LanguageCode>
          <Text>Adult</Text>
        </LocalizedText>
      </Name>
    </Category>
  </ConsumerCategories>
  <PriceCategories xmlns="http://www.torvozo.com/contractor/dtaservice/v9_1/contractor">
    <Category xmlns="http://www.torvozo.com/contractor/dtaservice/v9_1/common">
      <Id>STD</Id>
      <Name>
        <LocalizedText>
          <LanguageCode>en</LanguageCode>
          <Text>Standard</Text>
        </LocalizedText>
      </Name>
    </Category>
  </PriceCategories>
  <SwissTaxCalculationMode xmlns="http://www.torvozo.com/contractor/dtaservice/v9_1/contractor">false</SwissTaxCalculationMode>
</Catalog>' WHERE Partner_CompanyCode='C1' AND Partner_Code='P1';
UPDATE Contractor SET Contractor='<Contractor xmlns:xsd="http://www.w3.org/2001/XMLSchema" xmlns:xsi="http://www.w3.org/2001/XMLSchema-instance">
  <ContractorId xmlns="http://www.torvozo.com/contractor/dtaservice/v9_1/contractor">C1</ContractorId>
  <ContractorName xmlns="http://www.torvozo.com/contractor/dtaservice/v9_1/contractor">
    <LocalizedText xmlns="http://www.torvozo.com/contractor/dtaservice/v9_1/common">
      <LanguageCode>en</LanguageCode>
      <Text>Contractor 1</Text>
    </LocalizedText>
  </ContractorName>
  <DefaultLanguage xmlns="http://www.torvozo.com/contractor/dtaservice/v9_1/contractor">en</DefaultLanguage>
  <AccessLocations xmlns="http://www.torvozo.com/contractor/dtaservice/v9_1/contractor">
    <LocationDescriptor xsi:type="GateDescriptor">
      <Id>G1</Id>
      <Name>
        <LocalizedText xmlns="http://www.torvozo.com/contractor/dtaservice/v9_1/common">
          <LanguageCode>en</LanguageCode>
          <Text>Main gate</Text>
        </LocalizedText>
      </Name>
    </LocationDescriptor>
  </AccessLocations>
</Contractor>' WHERE Partner_CompanyCode='C1' AND Partner_Code='P1';
