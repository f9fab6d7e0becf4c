Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Data.sqlClient
Imports System.Xml
Imports ssiExportSolverModels
Imports zenroMex

Partial Public Class cImportExportComposites

    ''' <summary>
    ''' Writes every composite in moMasterComposites to msFileToImportExport as XML and returns
    ''' False only when an exception was caught. When moMasterComposites is Nothing it sets
    ''' msErrorMessage and still returns True, so callers need to check msErrorMessage as well as
    ''' the result.
    ''' </summary>
    Private Function ExportTAGSDataToXML() As Boolean

        ' bTransactionSuccess starts True, and the Catch block is the only place that sets it to
        ' False. A missing composite list, an empty list and a fully written file all end with the
        ' same True result.
        Dim bTransactionSuccess As Boolean
        bTransactionSuccess = True

        ' nCompositeFeedsCount is used as a lookup index and nCompFeedIndex as the loop position
        ' within a composite.
        Dim nCompositeFeedsCount, nCompositeListCount, nCompFeedIndex As Integer
        ' All three counters start at zero. The two For loops reassign the loop variables, and
        ' each IsFeedExits call overwrites nCompositeFeedsCount before anything reads it.
        nCompositeFeedsCount = 0
        nCompositeListCount = 0
        nCompFeedIndex = 0

        ' goWriterObj starts as Nothing so the Finally block can tell whether a writer was ever
        ' created. When there are no composites it stays Nothing, and no file is created or
        ' overwritten.
        Dim goWriterObj As XmlWriter = Nothing
        ' loComp is one feed-bank object, loaded once per call. It serves every lookup and every
        ' vitamin conversion in the export, for composites and for their component feeds alike.
        Dim loComp As cFeed_Master = Nothing
        ' Each successful lookup replaces loFeedChemicalComponent, first for the component feeds
        ' and then for the composite itself. Inside the nutrient block it therefore always holds
        ' the composite's own row and never a component row left from the first loop.
        Dim loFeedChemicalComponent As cFeedChemicalComponent
        ' nFeedIndex is kept apart from nCompositeFeedsCount. The composite's own lookup therefore
        ' does not disturb the index used for its component feeds, and the reverse holds too.
        Dim nFeedIndex As Integer
        ' bIsComposite decides only whether each Feed element gets Y or N under IsComposite.
        Dim bIsComposite As Boolean
        ' sProductType holds the fallback product type. It is written for any composite whose own
        ' product type is Nothing.
        Dim sProductType As String = ""

        ' The _AsFED pair holds the per-composite totals. The other pairs are work values for one
        ' component feed.
        Dim fCompDHAValue As Single = 0
        Dim fCompEPAValue As Single = 0
        Dim fCompDHAValue_AsFED As Single = 0

        Dim fCompEPAValue_AsFED As Single = 0

        Dim fCompDHA_AF_TOTAL As Single = 0
        Dim fCompEPA_AF_TOTAL As Single = 0


        ' Everything from loading the feed bank to closing the root element sits in one Try. Any
        ' failure, including one while opening the target file, therefore goes to the single Catch
        ' and then to the shared cleanup in Finally.
        Try
            ' Without the master composite list nothing is written, and only msErrorMessage
            ' reports it.
            If moMasterComposites Is Nothing = False Then
                ' A new cFeed_Master is created on every call, so nothing an earlier export loaded
                ' into loComp is reused here.
                loComp = New cFeed_Master
                ' These two settings are made before GetFeedDetails. The IsFeedExits and
                ' FeedChemicalComponent lookups below all use this same loComp.
                loComp.IsChemicalComponentRequired = True
                loComp.SourceToGetFeeds = mGlobal.SourceForFeed.FromMasterFeedbank


                ' bIsComposite is reassigned per feed in the Feeds loop before it is read.
                bIsComposite = loComp.GetFeedDetails()

                ' sProductType is always empty at this point. The default is therefore fetched
                ' once per export and used for every composite that has no product type of its
                ' own.
                If sProductType = "" Then
                    ' GetDefaultProductType runs at most once per export, however many composites
                    ' later fall back to it.
                    sProductType = GetDefaultProductType()
                End If

                ' Inside this With block every leading-dot member refers to moMasterComposites.
                ' The Working_Price line names moMasterComposites in full but reads the same
                ' object.
                With moMasterComposites
                    ' The writer is only created, and the file only opened, when at least one
                    ' composite exists.
                    If .NoOfCompositesInMasterFeedbank > 0 Then
                        ' XmlWriter.Create with a path creates the file or overwrites an existing
                        ' one.
                        goWriterObj = XmlWriter.Create(msFileToImportExport)
                        ' WriteStartDocument writes the XML declaration first, so the file is a
                        ' declaration followed by exactly one root element.
                        goWriterObj.WriteStartDocument()
                        ' All Composite elements go under this single root.
                        goWriterObj.WriteStartElement(msCompositeTAGS_List)

                        'Write the XML nodes.
                        For nCompositeListCount = 0 To .NoOfCompositesInMasterFeedbank - 1

                            ' The status line shows which composite is being written, so a long
                            ' export shows progress.
                            RaiseEvent DisplayStatus(mGlobal.GetLangString(122) & .CompositeName(nCompositeListCount))

                            ' The as-fed DHA and EPA totals build up over one composite's feeds,
                            ' so they must return to zero before each composite.
                            fCompDHAValue_AsFED = 0
                            fCompEPAValue_AsFED = 0

                            ' The loop runs NoOfFeedsInComposites times for this composite. With a
                            ' count of zero it does not run, both totals stay 0, and the DHA and
                            ' EPA elements are written as 0 if the composite's own row is found.
                            For nCompFeedIndex = 0 To .NoOfFeedsInComposites(nCompositeListCount) - 1

                                ' The per-feed values are cleared so that a feed which is not
                                ' found leaves nothing from the previous feed behind.
                                fCompDHAValue = 0
                                fCompDHA_AF_TOTAL = 0
                                fCompEPAValue = 0
                                fCompEPA_AF_TOTAL = 0

                                ' nCompositeFeedsCount receives the position that IsFeedExits
                                ' finds, and the next line uses it as the index into
                                ' FeedChemicalComponent. A component feed that is not found adds
                                ' nothing to the DHA and EPA totals.
                                If loComp.IsFeedExits(.FeedDetails(nCompositeListCount)(nCompFeedIndex), .FeedDetails(nCompositeListCount).FeedMillID(nCompFeedIndex), .FeedDetails(nCompositeListCount).FeedSourceID(nCompFeedIndex), nCompositeFeedsCount) Then
                                    ' Only FAT_EE, FAT_TFA_EE, FAT_DHA, FAT_EPA and General_DM are
                                    ' read from a component's row. Every other nutrient exported
                                    ' for the composite comes from the composite's own row further
                                    ' down.
                                    loFeedChemicalComponent = loComp.FeedChemicalComponent(nCompositeFeedsCount)

                                    ' DHA is taken as EE% times the total fatty acid fraction of
                                    ' EE times the DHA fraction of those acids. For example, EE
                                    ' 10, FAT_TFA_EE 80 and FAT_DHA 5 give 10 x 0.8 x 0.05 = 0.4.
                                    ' fCompDHA_AF_TOTAL holds this value before dry-matter
                                    ' scaling.
                                    fCompDHA_AF_TOTAL = loFeedChemicalComponent.FAT_EE * (loFeedChemicalComponent.FAT_TFA_EE / 100) * (loFeedChemicalComponent.FAT_DHA / 100)
                                    ' Scaling by DM moves the value to as-fed basis. With DM 90,
                                    ' 0.4 becomes 0.36.
                                    fCompDHAValue = fCompDHA_AF_TOTAL * (loFeedChemicalComponent.General_DM / 100)

                                    ' Each feed adds in proportion to its as-fed share of the
                                    ' composite. At 25%, 0.36 adds 0.09. The sum only equals a
                                    ' true composite value when the shares add up to 100.
                                    fCompDHAValue_AsFED += fCompDHAValue * (.FeedDetails(nCompositeListCount).FeedPercentageValue_AsFed(nCompFeedIndex) / 100)


                                    ' EPA uses the same chain as DHA, with FAT_EPA in place of
                                    ' FAT_DHA. With EE 10, FAT_TFA_EE 80 and FAT_EPA 3 it gives 10
                                    ' x 0.8 x 0.03 = 0.24.
                                    fCompEPA_AF_TOTAL = loFeedChemicalComponent.FAT_EE * (loFeedChemicalComponent.FAT_TFA_EE / 100) * (loFeedChemicalComponent.FAT_EPA / 100)
                                    ' At DM 90 the 0.24 becomes 0.216, the same dry-matter scaling
                                    ' that the DHA value gets.
                                    fCompEPAValue = fCompEPA_AF_TOTAL * (loFeedChemicalComponent.General_DM / 100)

                                    ' EPA is weighted like DHA. For example, two components with
                                    ' as-fed shares of 60 and 40 and EPA values of 0.2 and 0.216
                                    ' give 0.12 + 0.0864 = 0.2064 for the composite.
                                    fCompEPAValue_AsFED += fCompEPAValue * (.FeedDetails(nCompositeListCount).FeedPercentageValue_AsFed(nCompFeedIndex) / 100)
                                End If
                            Next

                            ' Child order inside Composite is identity, prices, nutrient elements,
                            ' then Feeds. The element is closed after Feeds is finished.
                            goWriterObj.WriteStartElement("Composite")

                            'Write the Composite details
                            goWriterObj.WriteStartElement("Name")
                            ' The composite name is written as stored. The same value is the
                            ' Tag_ID fallback and the name key of the composite's own nutrient
                            ' lookup below.
                            goWriterObj.WriteValue(.CompositeName(nCompositeListCount))
                            goWriterObj.WriteEndElement()
                            goWriterObj.WriteStartElement("Tag_ID")
                            ' The fallback applies only when the tag is Nothing. An empty string
                            ' is written as it is.
                            If .CompositeTAG_ID(nCompositeListCount) Is Nothing = False Then
                                ' The writer escapes markup characters such as & and < in the
                                ' value it writes, so tags and names need no escaping here.
                                goWriterObj.WriteValue(.CompositeTAG_ID(nCompositeListCount))
                            Else
                                ' A composite whose tag is Nothing is therefore exported with the
                                ' same text in Name and in Tag_ID.
                                goWriterObj.WriteValue(.CompositeName(nCompositeListCount))
                            End If
                            goWriterObj.WriteEndElement()

                            ' Some element names come from class members such as
                            ' msCompositeTAGS_Product_type, while others such as Name and Tag_ID
                            ' are literals. Renaming a member's text changes the element name in
                            ' every exported file.
                            goWriterObj.WriteStartElement(msCompositeTAGS_Product_type)
                            ' The default product type is used only when the composite's own value
                            ' is Nothing. An empty string is written as it is.
                            If .CompositeProductType(nCompositeListCount) Is Nothing = False Then
                                goWriterObj.WriteValue(.CompositeProductType(nCompositeListCount))
                            Else
                                ' This is the default fetched once before the loop. If that
                                ' default is an empty string, the element is still written, with
                                ' no text.
                                goWriterObj.WriteValue(sProductType)
                            End If
                            goWriterObj.WriteEndElement()

                            goWriterObj.WriteStartElement("Source")
                            ' Source is the same company id for every composite and every
                            ' component feed.
                            goWriterObj.WriteValue(cCompany.CompanyId)
                            goWriterObj.WriteEndElement()
                            ' Source_ID and Mill_ID carry the same two values that, with the name,
                            ' key the composite's own IsFeedExits lookup further down.
                            goWriterObj.WriteStartElement("Source_ID")
                            goWriterObj.WriteValue(.CompositeSourceID(nCompositeListCount))
                            goWriterObj.WriteEndElement()
                            goWriterObj.WriteStartElement("Mill_ID")
                            goWriterObj.WriteValue(.CompositeMillID(nCompositeListCount))
                            goWriterObj.WriteEndElement()

                            goWriterObj.WriteStartElement("Independent_Working_Price")
                            ' ToString runs before the write, so the element gets that text. For a
                            ' Boolean this is "True" or "False", whereas WriteValue of the Boolean
                            ' itself would write lower case.
                            goWriterObj.WriteValue(.IsWorkingPriceSet(nCompositeListCount).ToString)
                            goWriterObj.WriteEndElement()

                            ' Working_Price is the one composite field taken from the default
                            ' indexer rather than a named property. WriteValue formats it with the
                            ' writer's own rules.
                            goWriterObj.WriteStartElement("Working_Price")
                            ' Uses the default indexer of moMasterComposites for this composite.
                            goWriterObj.WriteValue(moMasterComposites(nCompositeListCount))
                            goWriterObj.WriteEndElement()

                            ' The composite's own nutrient row is found by its name, mill and
                            ' source, just as a component feed is. If that lookup fails, every
                            ' nutrient and additive element for this composite is left out,
                            ' including DHA and EPA, but the Feeds list is still written.
                            If loComp.IsFeedExits(.CompositeName(nCompositeListCount), .CompositeMillID(nCompositeListCount), .CompositeSourceID(nCompositeListCount), nFeedIndex) Then
                                ' The composite's own row supplies every value in this block
                                ' except DHA and EPA. Its General_DM is the factor that scales all
                                ' the other values.
                                loFeedChemicalComponent = loComp.FeedChemicalComponent(nFeedIndex)

                                ' DM is written unchanged, as a percent. Every value below it is
                                ' the stored figure multiplied by DM/100, so stored values must
                                ' stay on dry-matter basis.
                                goWriterObj.WriteStartElement(msCompositeTAGS_DM)
                                ' The Name attribute repeats the element name, so a reader can use
                                ' either one.
                                goWriterObj.WriteAttributeString("Name", msCompositeTAGS_DM)
                                ' The Unit and Value attribute names also come from members,
                                ' msCompositeTAGS_Unit and msCompositeTAGS_Value. Only the Name
                                ' attribute is a literal.
                                goWriterObj.WriteAttributeString(msCompositeTAGS_Unit, "%")
                                ' Under Option Strict Off a Single passed here is turned into text
                                ' by Visual Basic's implicit conversion, which uses the current
                                ' culture. The decimal separator in these attribute values
                                ' therefore follows regional settings, while numbers written with
                                ' WriteValue use XmlWriter's own culture-independent format.
                                goWriterObj.WriteAttributeString(msCompositeTAGS_Value, loFeedChemicalComponent.General_DM)
                                goWriterObj.WriteEndElement()

                                ' The unit attribute is only a label. Apart from vitamins A, D and
                                ' E, the multiplication by DM/100 changes dry-matter basis to
                                ' as-fed basis and never changes units. For example, 20 ppm at DM
                                ' 88 becomes 17.6 ppm AF.
                                goWriterObj.WriteStartElement(msCompositeTAGS_Amprolium_AF)
                                goWriterObj.WriteAttributeString("Name", msCompositeTAGS_Amprolium_AF)
                                goWriterObj.WriteAttributeString(msCompositeTAGS_Unit, "% AF")
                                goWriterObj.WriteAttributeString(msCompositeTAGS_Value, loFeedChemicalComponent.ADDITIVES_Amprolium * (loFeedChemicalComponent.General_DM / 100))
                                goWriterObj.WriteEndElement()

                                goWriterObj.WriteStartElement(msCompositeTAGS_Aureomycin_AF)
                                goWriterObj.WriteAttributeString("Name", msCompositeTAGS_Aureomycin_AF)
                                goWriterObj.WriteAttributeString(msCompositeTAGS_Unit, "ppm AF")
                                ' For example, Aureomycin stored as 50 ppm at DM 90 is written as
                                ' 45, still labelled ppm AF.
                                goWriterObj.WriteAttributeString(msCompositeTAGS_Value, loFeedChemicalComponent.ADDITIVES_Aureomycin * (loFeedChemicalComponent.General_DM / 100))
                                goWriterObj.WriteEndElement()


                                goWriterObj.WriteStartElement(msCompositeTAGS_Bambermycin_AF)
                                goWriterObj.WriteAttributeString("Name", msCompositeTAGS_Bambermycin_AF)
                                goWriterObj.WriteAttributeString(msCompositeTAGS_Unit, "g/kg AF")
                                ' Bambermycin stored as 2 g/kg at DM 85 is written as 1.7 g/kg AF.
                                goWriterObj.WriteAttributeString(msCompositeTAGS_Value, loFeedChemicalComponent.ADDITIVES_Bambermycin * (loFeedChemicalComponent.General_DM / 100))
                                goWriterObj.WriteEndElement()


                                goWriterObj.WriteStartElement(msCompositeTAGS_Beta_Agonist_AF)
                                goWriterObj.WriteAttributeString("Name", msCompositeTAGS_Beta_Agonist_AF)
                                goWriterObj.WriteAttributeString(msCompositeTAGS_Unit, "ppm AF")
                                ' A Beta_Agonist value of 30 ppm at DM 90 is written as 27.
                                goWriterObj.WriteAttributeString(msCompositeTAGS_Value, loFeedChemicalComponent.ADDITIVES_Beta_Agonist * (loFeedChemicalComponent.General_DM / 100))
                                goWriterObj.WriteEndElement()

                                goWriterObj.WriteStartElement(msCompositeTAGS_Beta_Carotene)
                                goWriterObj.WriteAttributeString("Name", msCompositeTAGS_Beta_Carotene)
                                ' Each unit label is a fixed literal chosen per element and is not
                                ' read from the field. If a field's stored unit changes, the
                                ' literal here must be changed by hand.
                                goWriterObj.WriteAttributeString(msCompositeTAGS_Unit, "% AF")
                                goWriterObj.WriteAttributeString(msCompositeTAGS_Value, loFeedChemicalComponent.Vit_Beta_Carotene * (loFeedChemicalComponent.General_DM / 100))
                                goWriterObj.WriteEndElement()

                                goWriterObj.WriteStartElement(msCompositeTAGS_Carotene_AF)
                                goWriterObj.WriteAttributeString("Name", msCompositeTAGS_Carotene_AF)
                                goWriterObj.WriteAttributeString(msCompositeTAGS_Unit, "ppm AF")
                                ' A Carotene value of 15 ppm at DM 60 is written as 9, so wetter
                                ' composites show smaller as-fed figures for the same dry-matter
                                ' content.
                                goWriterObj.WriteAttributeString(msCompositeTAGS_Value, loFeedChemicalComponent.Vit_Carotene * (loFeedChemicalComponent.General_DM / 100))
                                goWriterObj.WriteEndElement()

                                goWriterObj.WriteStartElement(msCompositeTAGS_Choline_AF)
                                goWriterObj.WriteAttributeString("Name", msCompositeTAGS_Choline_AF)
                                goWriterObj.WriteAttributeString(msCompositeTAGS_Unit, "ppm AF")
                                ' At DM 100 the factor DM/100 is 1, so Choline, like every scaled
                                ' value, is written unchanged.
                                goWriterObj.WriteAttributeString(msCompositeTAGS_Value, loFeedChemicalComponent.Vit_Choline * (loFeedChemicalComponent.General_DM / 100))
                                goWriterObj.WriteEndElement()

                                goWriterObj.WriteStartElement(msCompositeTAGS_DHA_AF)
                                goWriterObj.WriteAttributeString("Name", msCompositeTAGS_DHA_AF)
                                goWriterObj.WriteAttributeString(msCompositeTAGS_Unit, "% AF")
                                ' This value is not read from the composite's own row. It is the
                                ' as-fed DHA summed from the component feeds in the first loop, so
                                ' it changes with their percentages.
                                goWriterObj.WriteAttributeString(msCompositeTAGS_Value, fCompDHAValue_AsFED)
                                goWriterObj.WriteEndElement()


                                goWriterObj.WriteStartElement(msCompositeTAGS_EDDI_AF)
                                goWriterObj.WriteAttributeString("Name", msCompositeTAGS_EDDI_AF)
                                goWriterObj.WriteAttributeString(msCompositeTAGS_Unit, "ppm AF")
                                ' If General_DM is 0, EDDI and every other scaled value in this
                                ' block are written as 0, while the DM element itself shows 0.
                                goWriterObj.WriteAttributeString(msCompositeTAGS_Value, loFeedChemicalComponent.ADDITIVES_EDDI * (loFeedChemicalComponent.General_DM / 100))
                                goWriterObj.WriteEndElement()

                                goWriterObj.WriteStartElement(msCompositeTAGS_Enzymes_AF)
                                goWriterObj.WriteAttributeString("Name", msCompositeTAGS_Enzymes_AF)
                                goWriterObj.WriteAttributeString(msCompositeTAGS_Unit, "act/kg AF")
                                ' Enzymes stored as 1000 act/kg at DM 92 are written as 920.
                                goWriterObj.WriteAttributeString(msCompositeTAGS_Value, loFeedChemicalComponent.ADDITIVES_Enzymes * (loFeedChemicalComponent.General_DM / 100))
                                goWriterObj.WriteEndElement()

                                goWriterObj.WriteStartElement(msCompositeTAGS_EPA_AF)
                                goWriterObj.WriteAttributeString("Name", msCompositeTAGS_EPA_AF)
                                goWriterObj.WriteAttributeString(msCompositeTAGS_Unit, "% AF")
                                ' Like DHA, this is the summed component value, not the
                                ' composite's FAT_EPA.
                                goWriterObj.WriteAttributeString(msCompositeTAGS_Value, fCompEPAValue_AsFED)
                                goWriterObj.WriteEndElement()

                                goWriterObj.WriteStartElement(msCompositeTAGS_Fenbendazole_AF)
                                goWriterObj.WriteAttributeString("Name", msCompositeTAGS_Fenbendazole_AF)
                                goWriterObj.WriteAttributeString(msCompositeTAGS_Unit, "% AF")
                                ' A Fenbendazole value of 0.1% at DM 90 is written as 0.09. Under
                                ' a culture that uses a comma as the decimal separator, the
                                ' attribute text is 0,09.
                                goWriterObj.WriteAttributeString(msCompositeTAGS_Value, loFeedChemicalComponent.ADDITIVES_Fenbendazole * (loFeedChemicalComponent.General_DM / 100))
                                goWriterObj.WriteEndElement()

                                goWriterObj.WriteStartElement(msCompositeTAGS_Flavor_AF)
                                goWriterObj.WriteAttributeString("Name", msCompositeTAGS_Flavor_AF)
                                goWriterObj.WriteAttributeString(msCompositeTAGS_Unit, "% AF")
                                ' A Flavor value of 0.5% at DM 90 is written as 0.45.
                                goWriterObj.WriteAttributeString(msCompositeTAGS_Value, loFeedChemicalComponent.ADDITIVES_Flavor * (loFeedChemicalComponent.General_DM / 100))
                                goWriterObj.WriteEndElement()

                                goWriterObj.WriteStartElement(msCompositeTAGS_Gosypol_AF)
                                goWriterObj.WriteAttributeString("Name", msCompositeTAGS_Gosypol_AF)
                                goWriterObj.WriteAttributeString(msCompositeTAGS_Unit, "% AF")
                                ' Gosypol is read from a General field rather than an ADDITIVES
                                ' field, but it is scaled in the same way. At DM 80, 0.05 becomes
                                ' 0.04.
                                goWriterObj.WriteAttributeString(msCompositeTAGS_Value, loFeedChemicalComponent.General_Gosypol * (loFeedChemicalComponent.General_DM / 100))
                                goWriterObj.WriteEndElement()

                                goWriterObj.WriteStartElement(msCompositeTAGS_Molybdenum_AF)
                                goWriterObj.WriteAttributeString("Name", msCompositeTAGS_Molybdenum_AF)
                                goWriterObj.WriteAttributeString(msCompositeTAGS_Unit, "ppm AF")
                                ' Molybdenum at 2 ppm and DM 50 is written as 1.
                                goWriterObj.WriteAttributeString(msCompositeTAGS_Value, loFeedChemicalComponent.Mineral_Molybdenum * (loFeedChemicalComponent.General_DM / 100))
                                goWriterObj.WriteEndElement()

                                goWriterObj.WriteStartElement(msCompositeTAGS_Neomycin_Base_AF)
                                goWriterObj.WriteAttributeString("Name", msCompositeTAGS_Neomycin_Base_AF)
                                goWriterObj.WriteAttributeString(msCompositeTAGS_Unit, "g/kg AF")
                                ' Neomycin_Base at 0.3 g/kg and DM 50 is written as 0.15.
                                goWriterObj.WriteAttributeString(msCompositeTAGS_Value, loFeedChemicalComponent.ADDITIVES_Neomycin_Base * (loFeedChemicalComponent.General_DM / 100))
                                goWriterObj.WriteEndElement()

                                goWriterObj.WriteStartElement(msCompositeTAGS_Rumatel_AF)
                                goWriterObj.WriteAttributeString("Name", msCompositeTAGS_Rumatel_AF)
                                goWriterObj.WriteAttributeString(msCompositeTAGS_Unit, "% AF")
                                ' Rumatel at 0.2% and DM 95 is written as 0.19.
                                goWriterObj.WriteAttributeString(msCompositeTAGS_Value, loFeedChemicalComponent.ADDITIVES_Rumatel * (loFeedChemicalComponent.General_DM / 100))
                                goWriterObj.WriteEndElement()

                                goWriterObj.WriteStartElement(msCompositeTAGS_Salinomycin_AF)
                                goWriterObj.WriteAttributeString("Name", msCompositeTAGS_Salinomycin_AF)
                                goWriterObj.WriteAttributeString(msCompositeTAGS_Unit, "ppm AF")
                                ' Salinomycin at 20 ppm and DM 75 is written as 15.
                                goWriterObj.WriteAttributeString(msCompositeTAGS_Value, loFeedChemicalComponent.ADDITIVES_Salinomycin * (loFeedChemicalComponent.General_DM / 100))
                                goWriterObj.WriteEndElement()

                                goWriterObj.WriteStartElement(msCompositeTAGS_Tilmicosin_AF)
                                goWriterObj.WriteAttributeString("Name", msCompositeTAGS_Tilmicosin_AF)
                                goWriterObj.WriteAttributeString(msCompositeTAGS_Unit, "g/kg AF")
                                ' Tilmicosin at 0.4 g/kg and DM 90 is written as 0.36.
                                goWriterObj.WriteAttributeString(msCompositeTAGS_Value, loFeedChemicalComponent.ADDITIVES_Tilmicosin * (loFeedChemicalComponent.General_DM / 100))
                                goWriterObj.WriteEndElement()

                                goWriterObj.WriteStartElement(msCompositeTAGS_Toxin_Binders_AF)
                                goWriterObj.WriteAttributeString("Name", msCompositeTAGS_Toxin_Binders_AF)
                                goWriterObj.WriteAttributeString(msCompositeTAGS_Unit, "Act/kg AF")
                                ' Toxin_Binders at 500 Act/kg and DM 88 is written as 440.
                                goWriterObj.WriteAttributeString(msCompositeTAGS_Value, loFeedChemicalComponent.ADDITIVES_Toxin_Binders * (loFeedChemicalComponent.General_DM / 100))
                                goWriterObj.WriteEndElement()

                                goWriterObj.WriteStartElement(msCompositeTAGS_TSI_AF)
                                goWriterObj.WriteAttributeString("Name", msCompositeTAGS_TSI_AF)
                                goWriterObj.WriteAttributeString(msCompositeTAGS_Unit, "% AF")
                                ' TSI is another General field written among the additives. At DM
                                ' 90, 2 becomes 1.8.
                                goWriterObj.WriteAttributeString(msCompositeTAGS_Value, loFeedChemicalComponent.General_TSI * (loFeedChemicalComponent.General_DM / 100))
                                goWriterObj.WriteEndElement()


                                goWriterObj.WriteStartElement(msCompositeTAGS_Tylosin_AF)
                                goWriterObj.WriteAttributeString("Name", msCompositeTAGS_Tylosin_AF)
                                goWriterObj.WriteAttributeString(msCompositeTAGS_Unit, "g/kg AF")
                                ' Tylosin at 0.1 g/kg and DM 90 is written as 0.09.
                                goWriterObj.WriteAttributeString(msCompositeTAGS_Value, loFeedChemicalComponent.ADDITIVES_Tylosin * (loFeedChemicalComponent.General_DM / 100))
                                goWriterObj.WriteEndElement()

                                goWriterObj.WriteStartElement(msCompositeTAGS_Virginiamycin_AF)
                                goWriterObj.WriteAttributeString("Name", msCompositeTAGS_Virginiamycin_AF)
                                goWriterObj.WriteAttributeString(msCompositeTAGS_Unit, "ppm AF")
                                ' Virginiamycin at 25 ppm and DM 80 is written as 20.
                                goWriterObj.WriteAttributeString(msCompositeTAGS_Value, loFeedChemicalComponent.ADDITIVES_Virginiamycin * (loFeedChemicalComponent.General_DM / 100))
                                goWriterObj.WriteEndElement()

                                goWriterObj.WriteStartElement(msCompositeTAGS_Yeast_AF)
                                goWriterObj.WriteAttributeString("Name", msCompositeTAGS_Yeast_AF)
                                goWriterObj.WriteAttributeString(msCompositeTAGS_Unit, "10^6 cfu/kg AF")
                                ' The label puts Yeast in units of 10^6 cfu. A stored 5 at DM 80
                                ' is written as 4 under that label.
                                goWriterObj.WriteAttributeString(msCompositeTAGS_Value, loFeedChemicalComponent.ADDITIVES_Yeast * (loFeedChemicalComponent.General_DM / 100))
                                goWriterObj.WriteEndElement()

                                goWriterObj.WriteStartElement(msCompositeTAGS_Zilpaterol_AF)
                                goWriterObj.WriteAttributeString("Name", msCompositeTAGS_Zilpaterol_AF)
                                goWriterObj.WriteAttributeString(msCompositeTAGS_Unit, "g/kg AF")
                                ' Zilpaterol at 0.08 g/kg and DM 90 is written as 0.072.
                                goWriterObj.WriteAttributeString(msCompositeTAGS_Value, loFeedChemicalComponent.ADDITIVES_Zilpaterol * (loFeedChemicalComponent.General_DM / 100))
                                goWriterObj.WriteEndElement()

                                goWriterObj.WriteStartElement(msCompositeTAGS_Zinc_Bacitracin_AF)
                                goWriterObj.WriteAttributeString("Name", msCompositeTAGS_Zinc_Bacitracin_AF)
                                goWriterObj.WriteAttributeString(msCompositeTAGS_Unit, "ppm AF")
                                ' Zinc_Bacitracin at 30 ppm and DM 90 is written as 27.
                                goWriterObj.WriteAttributeString(msCompositeTAGS_Value, loFeedChemicalComponent.ADDITIVES_Zinc_Bacitracin * (loFeedChemicalComponent.General_DM / 100))
                                goWriterObj.WriteEndElement()

                                ' Element order in the file is exactly the order of these calls.
                                ' CP_NPN follows Zinc_Bacitracin here rather than sitting next to
                                ' CP further down.
                                goWriterObj.WriteStartElement(msCompositeTAGS_CP_NPN_AF)
                                goWriterObj.WriteAttributeString("Name", msCompositeTAGS_CP_NPN_AF)
                                goWriterObj.WriteAttributeString(msCompositeTAGS_Unit, "% AF")
                                ' CP_NPN at 1.5% and DM 88 is written as 1.32.
                                goWriterObj.WriteAttributeString(msCompositeTAGS_Value, loFeedChemicalComponent.General_CP_NPN * (loFeedChemicalComponent.General_DM / 100))
                                goWriterObj.WriteEndElement()

                                goWriterObj.WriteStartElement(msCompositeTAGS_BMD_AF)
                                goWriterObj.WriteAttributeString("Name", msCompositeTAGS_BMD_AF)
                                goWriterObj.WriteAttributeString(msCompositeTAGS_Unit, "ppm AF")
                                ' BMD at 55 ppm and DM 80 is written as 44.
                                goWriterObj.WriteAttributeString(msCompositeTAGS_Value, loFeedChemicalComponent.ADDITIVES_BMD * (loFeedChemicalComponent.General_DM / 100))
                                goWriterObj.WriteEndElement()

                                goWriterObj.WriteStartElement(msCompositeTAGS_FolicAcid_AF)
                                goWriterObj.WriteAttributeString("Name", msCompositeTAGS_FolicAcid_AF)
                                goWriterObj.WriteAttributeString(msCompositeTAGS_Unit, "ppm AF")
                                ' FolicAcid at 2 ppm and DM 90 is written as 1.8.
                                goWriterObj.WriteAttributeString(msCompositeTAGS_Value, loFeedChemicalComponent.Vit_FolicAcid * (loFeedChemicalComponent.General_DM / 100))
                                goWriterObj.WriteEndElement()


                                goWriterObj.WriteStartElement(msCompositeTAGS_Laidlomycin_AF)
                                goWriterObj.WriteAttributeString("Name", msCompositeTAGS_Laidlomycin_AF)
                                goWriterObj.WriteAttributeString(msCompositeTAGS_Unit, "ppm AF")
                                ' Laidlomycin at 10 ppm and DM 70 is written as 7.
                                goWriterObj.WriteAttributeString(msCompositeTAGS_Value, loFeedChemicalComponent.ADDITIVES_Laidlomycin * (loFeedChemicalComponent.General_DM / 100))
                                goWriterObj.WriteEndElement()

                                goWriterObj.WriteStartElement(msCompositeTAGS_Menadione_AF)
                                goWriterObj.WriteAttributeString("Name", msCompositeTAGS_Menadione_AF)
                                goWriterObj.WriteAttributeString(msCompositeTAGS_Unit, "ppm AF")
                                ' Menadione at 4 ppm and DM 50 is written as 2.
                                goWriterObj.WriteAttributeString(msCompositeTAGS_Value, loFeedChemicalComponent.Vit_Menadione * (loFeedChemicalComponent.General_DM / 100))
                                goWriterObj.WriteEndElement()


                                goWriterObj.WriteStartElement(msCompositeTAGS_PantothenicAcid_AF)
                                goWriterObj.WriteAttributeString("Name", msCompositeTAGS_PantothenicAcid_AF)
                                goWriterObj.WriteAttributeString(msCompositeTAGS_Unit, "ppm AF")
                                ' PantothenicAcid at 20 ppm and DM 85 is written as 17.
                                goWriterObj.WriteAttributeString(msCompositeTAGS_Value, loFeedChemicalComponent.Vit_PantothenicAcid * (loFeedChemicalComponent.General_DM / 100))
                                goWriterObj.WriteEndElement()

                                goWriterObj.WriteStartElement(msCompositeTAGS_Poloxalene_AF)
                                goWriterObj.WriteAttributeString("Name", msCompositeTAGS_Poloxalene_AF)
                                goWriterObj.WriteAttributeString(msCompositeTAGS_Unit, "ppm AF")
                                ' Poloxalene at 100 ppm and DM 90 is written as 90.
                                goWriterObj.WriteAttributeString(msCompositeTAGS_Value, loFeedChemicalComponent.ADDITIVES_Poloxalene * (loFeedChemicalComponent.General_DM / 100))
                                goWriterObj.WriteEndElement()

                                goWriterObj.WriteStartElement(msCompositeTAGS_Pyridoxine_AF)
                                goWriterObj.WriteAttributeString("Name", msCompositeTAGS_Pyridoxine_AF)
                                goWriterObj.WriteAttributeString(msCompositeTAGS_Unit, "ppm AF")
                                ' Pyridoxine at 5 ppm and DM 60 is written as 3.
                                goWriterObj.WriteAttributeString(msCompositeTAGS_Value, loFeedChemicalComponent.Vit_Pyridoxine * (loFeedChemicalComponent.General_DM / 100))
                                goWriterObj.WriteEndElement()

                                goWriterObj.WriteStartElement(msCompositeTAGS_Ractopamine_AF)
                                goWriterObj.WriteAttributeString("Name", msCompositeTAGS_Ractopamine_AF)
                                goWriterObj.WriteAttributeString(msCompositeTAGS_Unit, "ppm AF")
                                ' Ractopamine at 20 ppm and DM 90 is written as 18.
                                goWriterObj.WriteAttributeString(msCompositeTAGS_Value, loFeedChemicalComponent.ADDITIVES_Ractopamine * (loFeedChemicalComponent.General_DM / 100))
                                goWriterObj.WriteEndElement()

                                goWriterObj.WriteStartElement(msCompositeTAGS_Riboflavin_AF)
                                goWriterObj.WriteAttributeString("Name", msCompositeTAGS_Riboflavin_AF)
                                goWriterObj.WriteAttributeString(msCompositeTAGS_Unit, "ppm AF")
                                ' Riboflavin at 8 ppm and DM 75 is written as 6.
                                goWriterObj.WriteAttributeString(msCompositeTAGS_Value, loFeedChemicalComponent.Vit_Riboflavin * (loFeedChemicalComponent.General_DM / 100))
                                goWriterObj.WriteEndElement()


                                goWriterObj.WriteStartElement(msCompositeTAGS_Sulfamethazine_AF)
                                goWriterObj.WriteAttributeString("Name", msCompositeTAGS_Sulfamethazine_AF)
                                goWriterObj.WriteAttributeString(msCompositeTAGS_Unit, "ppm AF")
                                ' Sulfamethazine at 350 ppm and DM 80 is written as 280.
                                goWriterObj.WriteAttributeString(msCompositeTAGS_Value, loFeedChemicalComponent.ADDITIVES_Sulfamethazine * (loFeedChemicalComponent.General_DM / 100))
                                goWriterObj.WriteEndElement()

                                goWriterObj.WriteStartElement(msCompositeTAGS_Vit_B12_AF)
                                goWriterObj.WriteAttributeString("Name", msCompositeTAGS_Vit_B12_AF)
                                goWriterObj.WriteAttributeString(msCompositeTAGS_Unit, "ppm AF")
                                ' Vit_B12 at 0.05 ppm and DM 90 is written as 0.045.
                                goWriterObj.WriteAttributeString(msCompositeTAGS_Value, loFeedChemicalComponent.Vit_Vit_B12 * (loFeedChemicalComponent.General_DM / 100))
                                goWriterObj.WriteEndElement()

                                goWriterObj.WriteStartElement(msCompositeTAGS_Vit_C_AF)
                                goWriterObj.WriteAttributeString("Name", msCompositeTAGS_Vit_C_AF)
                                goWriterObj.WriteAttributeString(msCompositeTAGS_Unit, "ppm AF")
                                ' Vit_C at 200 ppm and DM 25 is written as 50, which shows how
                                ' strongly a very wet composite is scaled down.
                                goWriterObj.WriteAttributeString(msCompositeTAGS_Value, loFeedChemicalComponent.Vit_Vit_C * (loFeedChemicalComponent.General_DM / 100))
                                goWriterObj.WriteEndElement()


                                goWriterObj.WriteStartElement(msCompositeTAGS_ADF_AF)
                                goWriterObj.WriteAttributeString("Name", msCompositeTAGS_ADF_AF)
                                goWriterObj.WriteAttributeString(msCompositeTAGS_Unit, "% AF")
                                ' ADF at 30% and DM 35 is written as 10.5% AF.
                                goWriterObj.WriteAttributeString(msCompositeTAGS_Value, loFeedChemicalComponent.CHO_ADF * (loFeedChemicalComponent.General_DM / 100))
                                goWriterObj.WriteEndElement()

                                goWriterObj.WriteStartElement(msCompositeTAGS_CP_AF)
                                goWriterObj.WriteAttributeString("Name", msCompositeTAGS_CP_AF)
                                goWriterObj.WriteAttributeString(msCompositeTAGS_Unit, "% AF")
                                ' CP at 20% and DM 90 is written as 18.
                                goWriterObj.WriteAttributeString(msCompositeTAGS_Value, loFeedChemicalComponent.Protine_CP * (loFeedChemicalComponent.General_DM / 100))
                                goWriterObj.WriteEndElement()

                                goWriterObj.WriteStartElement(msCompositeTAGS_EE_AF)
                                goWriterObj.WriteAttributeString("Name", msCompositeTAGS_EE_AF)
                                goWriterObj.WriteAttributeString(msCompositeTAGS_Unit, "% AF")
                                ' EE is the composite's own EE scaled by its own DM, so EE 10 at
                                ' DM 90 writes 9. It is not built from the components the way the
                                ' DHA and EPA values are, so the two may rest on different
                                ' figures.
                                goWriterObj.WriteAttributeString(msCompositeTAGS_Value, loFeedChemicalComponent.FAT_EE * (loFeedChemicalComponent.General_DM / 100))
                                goWriterObj.WriteEndElement()


                                goWriterObj.WriteStartElement(msCompositeTAGS_Starch_AF)
                                goWriterObj.WriteAttributeString("Name", msCompositeTAGS_Starch_AF)
                                goWriterObj.WriteAttributeString(msCompositeTAGS_Unit, "% AF")
                                ' Starch at 60% and DM 85 is written as 51.
                                goWriterObj.WriteAttributeString(msCompositeTAGS_Value, loFeedChemicalComponent.CHO_Starch * (loFeedChemicalComponent.General_DM / 100))
                                goWriterObj.WriteEndElement()


                                goWriterObj.WriteStartElement(msCompositeTAGS_Sugar_AF)
                                goWriterObj.WriteAttributeString("Name", msCompositeTAGS_Sugar_AF)
                                goWriterObj.WriteAttributeString(msCompositeTAGS_Unit, "% AF")
                                ' Sugar at 5% and DM 40 is written as 2.
                                goWriterObj.WriteAttributeString(msCompositeTAGS_Value, loFeedChemicalComponent.CHO_Sugar * (loFeedChemicalComponent.General_DM / 100))
                                goWriterObj.WriteEndElement()

                                goWriterObj.WriteStartElement(msCompositeTAGS_Ca_AF)
                                goWriterObj.WriteAttributeString("Name", msCompositeTAGS_Ca_AF)
                                goWriterObj.WriteAttributeString(msCompositeTAGS_Unit, "% AF")
                                ' Calcium at 0.8% and DM 90 is written as 0.72.
                                goWriterObj.WriteAttributeString(msCompositeTAGS_Value, loFeedChemicalComponent.Mineral_Calcium * (loFeedChemicalComponent.General_DM / 100))
                                goWriterObj.WriteEndElement()


                                goWriterObj.WriteStartElement(msCompositeTAGS_Chlortetracycline_AF)
                                goWriterObj.WriteAttributeString("Name", msCompositeTAGS_Chlortetracycline_AF)
                                goWriterObj.WriteAttributeString(msCompositeTAGS_Unit, "ppm AF")
                                ' Chlortetracycline at 70 ppm and DM 90 is written as 63.
                                goWriterObj.WriteAttributeString(msCompositeTAGS_Value, loFeedChemicalComponent.ADDITIVES_Chlortetracycline * (loFeedChemicalComponent.General_DM / 100))
                                goWriterObj.WriteEndElement()

                                goWriterObj.WriteStartElement(msCompositeTAGS_Chromium_AF)
                                goWriterObj.WriteAttributeString("Name", msCompositeTAGS_Chromium_AF)
                                goWriterObj.WriteAttributeString(msCompositeTAGS_Unit, "ppm AF")
                                ' Chromium is read from a Vit field. At 0.5 ppm and DM 80 it is
                                ' written as 0.4.
                                goWriterObj.WriteAttributeString(msCompositeTAGS_Value, loFeedChemicalComponent.Vit_Chromium * (loFeedChemicalComponent.General_DM / 100))
                                goWriterObj.WriteEndElement()

                                goWriterObj.WriteStartElement(msCompositeTAGS_Cl_AF)
                                goWriterObj.WriteAttributeString("Name", msCompositeTAGS_Cl_AF)
                                goWriterObj.WriteAttributeString(msCompositeTAGS_Unit, "% AF")
                                ' Chlorine at 0.3% and DM 90 is written as 0.27.
                                goWriterObj.WriteAttributeString(msCompositeTAGS_Value, loFeedChemicalComponent.Mineral_Chlorine * (loFeedChemicalComponent.General_DM / 100))
                                goWriterObj.WriteEndElement()

                                goWriterObj.WriteStartElement(msCompositeTAGS_Co_AF)
                                goWriterObj.WriteAttributeString("Name", msCompositeTAGS_Co_AF)
                                goWriterObj.WriteAttributeString(msCompositeTAGS_Unit, "ppm AF")
                                goWriterObj.WriteAttributeString(msCompositeTAGS_Value, loFeedChemicalComponent.Mineral_Cobolt * (loFeedChemicalComponent.General_DM / 100))
                                goWriterObj.WriteEndElement()


                                goWriterObj.WriteStartElement(msCompositeTAGS_Cu_AF)
                                goWriterObj.WriteAttributeString("Name", msCompositeTAGS_Cu_AF)
                                goWriterObj.WriteAttributeString(msCompositeTAGS_Unit, "ppm AF")
                                ' Copper at 15 ppm and DM 60 is written as 9.
                                goWriterObj.WriteAttributeString(msCompositeTAGS_Value, loFeedChemicalComponent.Mineral_Copper * (loFeedChemicalComponent.General_DM / 100))
                                goWriterObj.WriteEndElement()

                                goWriterObj.WriteStartElement(msCompositeTAGS_Decoquinate_AF)
                                goWriterObj.WriteAttributeString("Name", msCompositeTAGS_Decoquinate_AF)
                                goWriterObj.WriteAttributeString(msCompositeTAGS_Unit, "ppm AF")
                                ' Decoquinate at 30 ppm and DM 90 is written as 27.
                                goWriterObj.WriteAttributeString(msCompositeTAGS_Value, loFeedChemicalComponent.ADDITIVES_Decoquinate * (loFeedChemicalComponent.General_DM / 100))
                                goWriterObj.WriteEndElement()

                                goWriterObj.WriteStartElement(msCompositeTAGS_Fe_AF)
                                goWriterObj.WriteAttributeString("Name", msCompositeTAGS_Fe_AF)
                                goWriterObj.WriteAttributeString(msCompositeTAGS_Unit, "ppm AF")
                                ' Iron at 200 ppm and DM 85 is written as 170.
                                goWriterObj.WriteAttributeString(msCompositeTAGS_Value, loFeedChemicalComponent.Mineral_Iron * (loFeedChemicalComponent.General_DM / 100))
                                goWriterObj.WriteEndElement()

                                goWriterObj.WriteStartElement(msCompositeTAGS_I_AF)
                                goWriterObj.WriteAttributeString("Name", msCompositeTAGS_I_AF)
                                goWriterObj.WriteAttributeString(msCompositeTAGS_Unit, "ppm AF")
                                ' Iodine at 0.5 ppm and DM 90 is written as 0.45.
                                goWriterObj.WriteAttributeString(msCompositeTAGS_Value, loFeedChemicalComponent.Mineral_Iodine * (loFeedChemicalComponent.General_DM / 100))
                                goWriterObj.WriteEndElement()

                                goWriterObj.WriteStartElement(msCompositeTAGS_K_AF)
                                goWriterObj.WriteAttributeString("Name", msCompositeTAGS_K_AF)
                                goWriterObj.WriteAttributeString(msCompositeTAGS_Unit, "% AF")
                                ' Potassium at 1.2% and DM 50 is written as 0.6.
                                goWriterObj.WriteAttributeString(msCompositeTAGS_Value, loFeedChemicalComponent.Mineral_Potassium * (loFeedChemicalComponent.General_DM / 100))
                                goWriterObj.WriteEndElement()

                                goWriterObj.WriteStartElement(msCompositeTAGS_Lasalocid_AF)
                                goWriterObj.WriteAttributeString("Name", msCompositeTAGS_Lasalocid_AF)
                                goWriterObj.WriteAttributeString(msCompositeTAGS_Unit, "ppm AF")
                                ' Lasalocid at 30 ppm and DM 80 is written as 24.
                                goWriterObj.WriteAttributeString(msCompositeTAGS_Value, loFeedChemicalComponent.ADDITIVES_Lasalocid * (loFeedChemicalComponent.General_DM / 100))
                                goWriterObj.WriteEndElement()

                                goWriterObj.WriteStartElement(msCompositeTAGS_Mg_AF)
                                goWriterObj.WriteAttributeString("Name", msCompositeTAGS_Mg_AF)
                                goWriterObj.WriteAttributeString(msCompositeTAGS_Unit, "% AF")
                                ' Magnesium at 0.25% and DM 88 is written as 0.22.
                                goWriterObj.WriteAttributeString(msCompositeTAGS_Value, loFeedChemicalComponent.Mineral_Magnesium * (loFeedChemicalComponent.General_DM / 100))
                                goWriterObj.WriteEndElement()

                                goWriterObj.WriteStartElement(msCompositeTAGS_Mn_AF)
                                goWriterObj.WriteAttributeString("Name", msCompositeTAGS_Mn_AF)
                                goWriterObj.WriteAttributeString(msCompositeTAGS_Unit, "ppm AF")
                                ' Manganese at 50 ppm and DM 90 is written as 45.
                                goWriterObj.WriteAttributeString(msCompositeTAGS_Value, loFeedChemicalComponent.Mineral_Manganese * (loFeedChemicalComponent.General_DM / 100))
                                goWriterObj.WriteEndElement()

                                goWriterObj.WriteStartElement(msCompositeTAGS_Monensin_AF)
                                goWriterObj.WriteAttributeString("Name", msCompositeTAGS_Monensin_AF)
                                goWriterObj.WriteAttributeString(msCompositeTAGS_Unit, "ppm AF")
                                ' Monensin at 33 ppm and DM 90 is written as 29.7.
                                goWriterObj.WriteAttributeString(msCompositeTAGS_Value, loFeedChemicalComponent.ADDITIVES_Monensin * (loFeedChemicalComponent.General_DM / 100))
                                goWriterObj.WriteEndElement()

                                goWriterObj.WriteStartElement(msCompositeTAGS_Na_AF)
                                goWriterObj.WriteAttributeString("Name", msCompositeTAGS_Na_AF)
                                goWriterObj.WriteAttributeString(msCompositeTAGS_Unit, "% AF")
                                ' Sodium at 0.2% and DM 90 is written as 0.18.
                                goWriterObj.WriteAttributeString(msCompositeTAGS_Value, loFeedChemicalComponent.Mineral_Sodium * (loFeedChemicalComponent.General_DM / 100))
                                goWriterObj.WriteEndElement()

                                goWriterObj.WriteStartElement(msCompositeTAGS_Oxytetracyline_AF)
                                goWriterObj.WriteAttributeString("Name", msCompositeTAGS_Oxytetracyline_AF)
                                goWriterObj.WriteAttributeString(msCompositeTAGS_Unit, "ppm AF")
                                ' Oxytetracycline at 100 ppm and DM 65 is written as 65.
                                goWriterObj.WriteAttributeString(msCompositeTAGS_Value, loFeedChemicalComponent.ADDITIVES_Oxytetracycline * (loFeedChemicalComponent.General_DM / 100))
                                goWriterObj.WriteEndElement()

                                goWriterObj.WriteStartElement(msCompositeTAGS_P_AF)
                                goWriterObj.WriteAttributeString("Name", msCompositeTAGS_P_AF)
                                goWriterObj.WriteAttributeString(msCompositeTAGS_Unit, "% AF")
                                ' Phosphorus at 0.4% and DM 90 is written as 0.36.
                                goWriterObj.WriteAttributeString(msCompositeTAGS_Value, loFeedChemicalComponent.Mineral_Phosphorus * (loFeedChemicalComponent.General_DM / 100))
                                goWriterObj.WriteEndElement()

                                goWriterObj.WriteStartElement(msCompositeTAGS_S_AF)
                                goWriterObj.WriteAttributeString("Name", msCompositeTAGS_S_AF)
                                goWriterObj.WriteAttributeString(msCompositeTAGS_Unit, "% AF")
                                ' Sulfur at 0.2% and DM 75 is written as 0.15.
                                goWriterObj.WriteAttributeString(msCompositeTAGS_Value, loFeedChemicalComponent.Mineral_Sulfur * (loFeedChemicalComponent.General_DM / 100))
                                goWriterObj.WriteEndElement()

                                goWriterObj.WriteStartElement(msCompositeTAGS_Se_AF)
                                goWriterObj.WriteAttributeString("Name", msCompositeTAGS_Se_AF)
                                goWriterObj.WriteAttributeString(msCompositeTAGS_Unit, "ppm AF")
                                ' Selenium at 0.3 ppm and DM 90 is written as 0.27.
                                goWriterObj.WriteAttributeString(msCompositeTAGS_Value, loFeedChemicalComponent.Mineral_Selenium * (loFeedChemicalComponent.General_DM / 100))
                                goWriterObj.WriteEndElement()

                                goWriterObj.WriteStartElement(msCompositeTAGS_VitA_AF)
                                goWriterObj.WriteAttributeString("Name", msCompositeTAGS_VitA_AF)
                                goWriterObj.WriteAttributeString(msCompositeTAGS_Unit, "KIU/kg AF")
                                ' Only in English units is the value passed through
                                ' ConvertValueToMetricUnit. The unit label stays the same in both
                                ' modes.
                                If (cProgramSettings.CurrentUnit = mGlobal.Units.English_Label) Then
                                    ' DM scaling happens before ConvertValueToMetricUnit, so the
                                    ' conversion receives the as-fed figure. For example, a stored
                                    ' 10 at DM 90 passes 9 to the conversion.
                                    goWriterObj.WriteAttributeString(msCompositeTAGS_Value, loComp.ConvertValueToMetricUnit(loFeedChemicalComponent.Vit_Vitamin_A * (loFeedChemicalComponent.General_DM / 100), mGlobal.ConverionFor.ForVit_NEL))
                                Else
                                    ' In any other unit setting the as-fed figure is written
                                    ' directly. The same stored value can therefore export as two
                                    ' different numbers depending on CurrentUnit.
                                    goWriterObj.WriteAttributeString(msCompositeTAGS_Value, loFeedChemicalComponent.Vit_Vitamin_A * (loFeedChemicalComponent.General_DM / 100))
                                End If
                                goWriterObj.WriteEndElement()

                                goWriterObj.WriteStartElement(msCompositeTAGS_VitD_AF)
                                goWriterObj.WriteAttributeString("Name", msCompositeTAGS_VitD_AF)
                                goWriterObj.WriteAttributeString(msCompositeTAGS_Unit, "KIU/kg AF")
                                ' Same unit handling as vitamin A.
                                If (cProgramSettings.CurrentUnit = mGlobal.Units.English_Label) Then
                                    ' Vitamin D passes the same ForVit_NEL selector to the
                                    ' conversion as vitamin A does.
                                    goWriterObj.WriteAttributeString(msCompositeTAGS_Value, loComp.ConvertValueToMetricUnit(loFeedChemicalComponent.Vit_Vitamin_D * (loFeedChemicalComponent.General_DM / 100), mGlobal.ConverionFor.ForVit_NEL))
                                Else
                                    goWriterObj.WriteAttributeString(msCompositeTAGS_Value, loFeedChemicalComponent.Vit_Vitamin_D * (loFeedChemicalComponent.General_DM / 100))
                                End If
                                goWriterObj.WriteEndElement()

                                goWriterObj.WriteStartElement(msCompositeTAGS_VitE_AF)
                                goWriterObj.WriteAttributeString("Name", msCompositeTAGS_VitE_AF)
                                goWriterObj.WriteAttributeString(msCompositeTAGS_Unit, "IU/kg AF")
                                ' Same unit handling as vitamin A, with the label IU/kg.
                                If (cProgramSettings.CurrentUnit = mGlobal.Units.English_Label) Then
                                    ' Vitamin E uses that same selector, so A, D and E all go
                                    ' through one conversion path.
                                    goWriterObj.WriteAttributeString(msCompositeTAGS_Value, loComp.ConvertValueToMetricUnit(loFeedChemicalComponent.Vit_Vitamin_E * (loFeedChemicalComponent.General_DM / 100), mGlobal.ConverionFor.ForVit_NEL))
                                Else
                                    goWriterObj.WriteAttributeString(msCompositeTAGS_Value, loFeedChemicalComponent.Vit_Vitamin_E * (loFeedChemicalComponent.General_DM / 100))
                                End If
                                goWriterObj.WriteEndElement()

                                goWriterObj.WriteStartElement(msCompositeTAGS_Zn_AF)
                                goWriterObj.WriteAttributeString("Name", msCompositeTAGS_Zn_AF)
                                goWriterObj.WriteAttributeString(msCompositeTAGS_Unit, "ppm AF")
                                ' Zinc at 40 ppm and DM 90 is written as 36.
                                goWriterObj.WriteAttributeString(msCompositeTAGS_Value, loFeedChemicalComponent.Mineral_Zinc * (loFeedChemicalComponent.General_DM / 100))
                                goWriterObj.WriteEndElement()

                                goWriterObj.WriteStartElement(msCompositeTAGS_Biotin_AF)
                                goWriterObj.WriteAttributeString("Name", msCompositeTAGS_Biotin_AF)
                                goWriterObj.WriteAttributeString(msCompositeTAGS_Unit, "ppm AF")
                                ' Biotin at 1 ppm and DM 40 is written as 0.4.
                                goWriterObj.WriteAttributeString(msCompositeTAGS_Value, loFeedChemicalComponent.Vit_Biotin * (loFeedChemicalComponent.General_DM / 100))
                                goWriterObj.WriteEndElement()

                                goWriterObj.WriteStartElement(msCompositeTAGS_Diflubenzuron_AF)
                                goWriterObj.WriteAttributeString("Name", msCompositeTAGS_Diflubenzuron_AF)
                                goWriterObj.WriteAttributeString(msCompositeTAGS_Unit, "% AF")
                                ' The element name and the property it reads have different names.
                                ' This pairing is what puts that property under this tag.
                                goWriterObj.WriteAttributeString(msCompositeTAGS_Value, loFeedChemicalComponent.ADDITIVES_Clarifly * (loFeedChemicalComponent.General_DM / 100))
                                goWriterObj.WriteEndElement()

                                goWriterObj.WriteStartElement(msCompositeTAGS_Methoprene_AF)
                                goWriterObj.WriteAttributeString("Name", msCompositeTAGS_Methoprene_AF)
                                goWriterObj.WriteAttributeString(msCompositeTAGS_Unit, "% AF")
                                ' The element name and the property read differ here as well. Keep
                                ' the pairing if either is renamed.
                                goWriterObj.WriteAttributeString(msCompositeTAGS_Value, loFeedChemicalComponent.ADDITIVES_Altosid * (loFeedChemicalComponent.General_DM / 100))
                                goWriterObj.WriteEndElement()

                                goWriterObj.WriteStartElement(msCompositeTAGS_MGA_AF)
                                goWriterObj.WriteAttributeString("Name", msCompositeTAGS_MGA_AF)
                                goWriterObj.WriteAttributeString(msCompositeTAGS_Unit, "ppm AF")
                                ' MGA at 0.5 ppm and DM 90 is written as 0.45.
                                goWriterObj.WriteAttributeString(msCompositeTAGS_Value, loFeedChemicalComponent.ADDITIVES_MGA * (loFeedChemicalComponent.General_DM / 100))
                                goWriterObj.WriteEndElement()

                                goWriterObj.WriteStartElement(msCompositeTAGS_Niacin_AF)
                                goWriterObj.WriteAttributeString("Name", msCompositeTAGS_Niacin_AF)
                                goWriterObj.WriteAttributeString(msCompositeTAGS_Unit, "% AF")
                                ' Niacin carries the label % AF and is scaled like the rest. At DM
                                ' 80, 2 becomes 1.6.
                                goWriterObj.WriteAttributeString(msCompositeTAGS_Value, loFeedChemicalComponent.Vit_Niacin * (loFeedChemicalComponent.General_DM / 100))
                                goWriterObj.WriteEndElement()

                                goWriterObj.WriteStartElement(msCompositeTAGS_Salt_AF)
                                goWriterObj.WriteAttributeString("Name", msCompositeTAGS_Salt_AF)
                                goWriterObj.WriteAttributeString(msCompositeTAGS_Unit, "% AF")
                                ' Salt at 0.5% and DM 90 is written as 0.45.
                                goWriterObj.WriteAttributeString(msCompositeTAGS_Value, loFeedChemicalComponent.General_Salt * (loFeedChemicalComponent.General_DM / 100))
                                goWriterObj.WriteEndElement()

                                goWriterObj.WriteStartElement(msCompositeTAGS_Tetrachlorvinphos_AF)
                                goWriterObj.WriteAttributeString("Name", msCompositeTAGS_Tetrachlorvinphos_AF)
                                goWriterObj.WriteAttributeString(msCompositeTAGS_Unit, "% AF")
                                ' The element name and the property read differ here too.
                                goWriterObj.WriteAttributeString(msCompositeTAGS_Value, loFeedChemicalComponent.ADDITIVES_Rabon * (loFeedChemicalComponent.General_DM / 100))
                                goWriterObj.WriteEndElement()

                                goWriterObj.WriteStartElement(msCompositeTAGS_Thiamine_AF)
                                goWriterObj.WriteAttributeString("Name", msCompositeTAGS_Thiamine_AF)
                                goWriterObj.WriteAttributeString(msCompositeTAGS_Unit, "% AF")
                                ' Thiamine is the last nutrient element. Any element added after
                                ' it appears directly before Feeds.
                                goWriterObj.WriteAttributeString(msCompositeTAGS_Value, loFeedChemicalComponent.Vit_Thiamine * (loFeedChemicalComponent.General_DM / 100))
                                goWriterObj.WriteEndElement()
                            End If

                            ' Feeds is written for every composite, even when its own nutrient row
                            ' was not found.
                            goWriterObj.WriteStartElement("Feeds")

                            ' This walks the same component list, in the same order, as the DHA
                            ' and EPA loop above.
                            For nCompFeedIndex = 0 To .NoOfFeedsInComposites(nCompositeListCount) - 1
                                ' A Feed element is written for every component, whether or not it
                                ' was found in the feed bank. The Feeds list therefore always has
                                ' NoOfFeedsInComposites entries, while the DHA and EPA sums leave
                                ' out components that are not found.
                                goWriterObj.WriteStartElement("Feed")
                                goWriterObj.WriteStartElement("Name")
                                ' The feed name comes from the default indexer of FeedDetails, the
                                ' same expression the first loop passed to IsFeedExits as the
                                ' lookup key.
                                goWriterObj.WriteValue(.FeedDetails(nCompositeListCount)(nCompFeedIndex))
                                goWriterObj.WriteEndElement()
                                goWriterObj.WriteStartElement("Tag_ID")
                                ' Unlike the composite's Tag_ID, a component's TAG_ID has no
                                ' fallback to its name and is written as it is.
                                goWriterObj.WriteValue(.FeedDetails(nCompositeListCount).TAG_ID(nCompFeedIndex))
                                goWriterObj.WriteEndElement()
                                goWriterObj.WriteStartElement("Source")
                                ' Each Feed's Source is the same company id as its composite's
                                ' Source.
                                goWriterObj.WriteValue(cCompany.CompanyId)
                                goWriterObj.WriteEndElement()
                                goWriterObj.WriteStartElement("Source_ID")
                                goWriterObj.WriteValue(.FeedDetails(nCompositeListCount).FeedSourceID(nCompFeedIndex))
                                goWriterObj.WriteEndElement()
                                goWriterObj.WriteStartElement("Mill_ID")
                                goWriterObj.WriteValue(.FeedDetails(nCompositeListCount).FeedMillID(nCompFeedIndex))
                                goWriterObj.WriteEndElement()
                                ' Both the dry-matter share and the as-fed share of each feed are
                                ' written. The as-fed share is the one the DHA and EPA totals were
                                ' weighted by.
                                goWriterObj.WriteStartElement("DM_Per")
                                goWriterObj.WriteValue(.FeedDetails(nCompositeListCount).FeedPercentageValue_DM(nCompFeedIndex))
                                goWriterObj.WriteEndElement()
                                goWriterObj.WriteStartElement(msCompositeTAGS_CompFeedAFPercent)
                                ' For as-fed shares of 60 and 40, these are the numbers that
                                ' became the 0.6 and 0.4 weights in the DHA and EPA sums.
                                goWriterObj.WriteValue(.FeedDetails(nCompositeListCount).FeedPercentageValue_AsFed(nCompFeedIndex))
                                goWriterObj.WriteEndElement()
                                goWriterObj.WriteStartElement("IsComposite")
                                ' A component can itself be a composite. The flag is written as
                                ' "Y" or "N", not as a Boolean.
                                bIsComposite = .FeedDetails(nCompositeListCount).IsFeedAsComposite(nCompFeedIndex)
                                If bIsComposite = False Then
                                    goWriterObj.WriteValue("N")
                                Else
                                    goWriterObj.WriteValue("Y")
                                End If
                                goWriterObj.WriteEndElement()
                                ' This closes Feed. IsComposite was closed on the line above.
                                goWriterObj.WriteEndElement()
                            Next

                            ' This closes Feeds.
                            goWriterObj.WriteEndElement()

                            ' This closes Composite.
                            goWriterObj.WriteEndElement()
                        Next

                        ' This closes the root element opened before the loop.
                        goWriterObj.WriteEndElement()

                    End If

                    ' The writer is flushed and closed here on the normal path. The Finally block
                    ' closes it again only if it is still assigned.
                    If Not goWriterObj Is Nothing Then
                        ' Flush pushes any buffered output to the file before Close. An exception
                        ' here still reaches the Catch, so a failed final write makes the function
                        ' return False.
                        goWriterObj.Flush()
                        goWriterObj.Close()
                    End If
                    RaiseEvent DisplayStatus("")
                End With
            Else
                ' Language string 121 is the only signal on this path. No file is opened, so an
                ' existing target file is left as it was.
                msErrorMessage = mGlobal.GetLangString(121)
            End If
        Catch ex As Exception
            ' Only this path makes the function return False.
            bTransactionSuccess = False
            ' The exception is passed to moException, and the message names the target file.
            moException.HandleException(ex)
            'Message for crashed
            msErrorMessage = mGlobal.GetLangString(292) & msFileToImportExport
        Finally
            ' The status text is cleared on every exit, including after an exception.
            RaiseEvent DisplayStatus("")
            ' This runs on both paths, so the file handle is released even after an exception part
            ' way through writing.
            If Not goWriterObj Is Nothing Then
                ' Close is called here even after the normal path has already closed the writer.
                ' The variable is then set to Nothing.
                goWriterObj.Close()
                goWriterObj = Nothing
            End If
            ' The result is assigned in Finally, so it is set whether or not an exception
            ' occurred.
            ExportTAGSDataToXML = bTransactionSuccess
        End Try
    End Function


End Class
