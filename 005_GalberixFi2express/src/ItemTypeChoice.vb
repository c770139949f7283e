''' <summary>
''' Values follow declaration order from 0; inserting or reordering members renumbers every later
''' member, which shifts any stored numbers. Names are kept exactly as written.
''' </summary>
<System.SerializableAttribute(), _
 System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.1432")> _
Public Enum ItemTypeChoice

    fi23dpropertyspace

    fi2activity

    fi2activityarea

    fi2activityevent

    fi2activityperf

    fi2activityplan

    fi2activityspace

    fi2assessmentunit

    fi2businessidea

    fi2cadestrialbuilding

    fi2constructcomplex

    fi2descr

    fi2element

    fi2elementcomponent

    fi2employmentcontract

    fi2equipment

    fi2facilityuse

    fi2floor

    fi2function

    fi2goal

    fi2hierarchy

    fi2indicator

    fi2indicatorclass

    fi2indicatortype

    fi2leasecontract

    fi2method

    fi2missiondescr

    fi2organization

    fi2orgpartner

    fi2outcomemeasure

    fi2process

    fi2processinstance

    fi2property

    fi2propertycontract

    fi2propertyowner

    fi2purchcontract

    fi2qualification

    fi2resourcerecipe

    fi2resuserate

    fi2salecontract

    fi2space

    fi2spatisystem

    fi2strategy

    fi2structure

    fi2task

    fi2user

    valueunit

    fi2vision
End Enum
