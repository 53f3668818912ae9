' Builds and stores integer-keyed name tables for salvage materials, spells, skills, imbues,
' heritages, item sets and the values behind rule options, and lets each table be written to and
' read from XML. GameData owns one NameIdList per table, and defaultfill assigns a freshly built
' list to each table it fills, so calling it discards earlier contents of those fields. NameIdList
' keeps NameId rows in a Hashtable keyed by Id, so lookup, duplicate handling and enumeration all
' go by id, never by name or by the order of Add calls. Its IXmlSerializable methods write each
' row as a NameId element and read those elements back into the same Hashtable, using one lazily
' created XmlSerializer for NameId per list.
Imports System.Xml.Serialization

Public Class GameData
    ''' <summary>
    ''' Starts at 11 on every new instance because field initializers run in the constructor.
    ''' Nothing in this class reads or changes it afterwards, so it changes only when other code
    ''' assigns it or a deserialized value replaces it.
    ''' </summary>
    Public version As Integer = 11
    ''' <summary>
    ''' Descriptive text only: no method here reads it, so its wording has no effect on how the
    ''' tables are built, read or written.
    ''' </summary>
    Public info As String = "This file will be overwritten when the version does not match"
    ''' <summary>
    ''' Maps an integer key to free-text description. defaultfill puts in a single entry whose key
    ''' 15 is also the id of Black garnet in SalvageData, but nothing in this class links the two
    ''' tables.
    ''' </summary>
    Public SalvageInfo As SDictionary(Of Integer, String)

    ''' <summary>
    ''' These NameIdList fields are Nothing until defaultfill or deserialization assigns them, so
    ''' calling GetName or Item on one before that raises NullReferenceException.
    ''' </summary>
    Public SalvageData As NameIdList
    ''' <summary>
    ''' Each of these tables maps an integer id to one display name. Several of them reuse the same
    ''' name under different ids, so they can be searched by id but not reliably by name.
    ''' </summary>
    Public SpellData As NameIdList
    Public EquipSkill As NameIdList
    Public ImbueStrings As NameIdList
    Public HeritageStrings As NameIdList
    Public SetStrings As NameIdList

    ''' <summary>
    ''' defaultfill never assigns this field, so it is still Nothing after defaultfill runs and has
    ''' to be assigned or loaded before use.
    ''' </summary>
    Public SpellsFilter As NameIdList

    Public WeaponMasteryTypes As NameIdList

    ''' <summary>
    ''' RuleAppliesTo, RuleArmorCoverage, RuleArmorTypes and RuleWeaponDamageTypes are filled with
    ''' single-bit ids. RuleWeaponTypes uses small sequential ids starting at 0.
    ''' </summary>
    Public RuleAppliesTo As NameIdList
    Public RuleArmorCoverage As NameIdList
    Public RuleArmorTypes As NameIdList
    Public RuleWeaponTypes As NameIdList
    Public RuleWeaponDamageTypes As NameIdList

    ''' <summary>
    ''' Rebuilds every table except SpellsFilter from constants, assigning a new list each time, so
    ''' a second call replaces the tables rather than adding to them and drops anything added in
    ''' between. Rows go through NameIdList.Add, which keeps the first row for a repeated id. The
    ''' order of calls therefore matters only when an id repeats, because the Hashtable does not
    ''' keep insertion order. version and info are left untouched.
    ''' </summary>
    Public Sub defaultfill()
        ' A new SDictionary is created on each call, so after defaultfill it holds only the entry
        ' added next.
        SalvageInfo = New SDictionary(Of Integer, String)
        SalvageInfo.Add(15, "Increase armor level 20")

        ' Salvage ids run from 1 through 77 without gaps. GetName(15) on this table returns "Black
        ' garnet", and any id outside that range returns an empty string.
        SalvageData = New NameIdList
        SalvageData.Add("Ceramic", 1)
        SalvageData.Add("Porcelain", 2)
        SalvageData.Add("Cloth", 3)
        SalvageData.Add("Linen", 4)
        SalvageData.Add("Satin", 5)
        SalvageData.Add("Silk", 6)
        SalvageData.Add("Velvet", 7)
        SalvageData.Add("Wool", 8)
        SalvageData.Add("Gem", 9)
        SalvageData.Add("Agate", 10)
        SalvageData.Add("Amber", 11)
        SalvageData.Add("Amethyst", 12)
        SalvageData.Add("Aquamarine", 13)
        SalvageData.Add("Azurite", 14)
        SalvageData.Add("Black garnet", 15)
        SalvageData.Add("Black opal", 16)
        SalvageData.Add("Bloodstone", 17)
        SalvageData.Add("Carnelian", 18)
        SalvageData.Add("Citrine", 19)
        SalvageData.Add("Diamond", 20)
        SalvageData.Add("Emerald", 21)
        SalvageData.Add("Fire Opal", 22)
        SalvageData.Add("Green Garnet", 23)
        SalvageData.Add("Green Jade", 24)
        SalvageData.Add("Hematite", 25)
        SalvageData.Add("Imperial Topaz", 26)
        SalvageData.Add("Jet", 27)
        SalvageData.Add("Lapis Lazuli", 28)
        SalvageData.Add("Lavender Jade", 29)
        SalvageData.Add("Malachite", 30)
        SalvageData.Add("Moonstone", 31)
        SalvageData.Add("Onyx", 32)
        SalvageData.Add("Opal", 33)
        SalvageData.Add("Peridot", 34)
        SalvageData.Add("Red Garnet", 35)
        SalvageData.Add("Red Jade", 36)
        SalvageData.Add("Rose Quartz", 37)
        SalvageData.Add("Ruby", 38)
        SalvageData.Add("Sapphire", 39)
        SalvageData.Add("Smokey quartz", 40)
        SalvageData.Add("Sunstone", 41)
        SalvageData.Add("Tiger Eye", 42)
        SalvageData.Add("Tourmaline", 43)
        SalvageData.Add("Torquoise", 44)
        SalvageData.Add("White Jade", 45)
        SalvageData.Add("White Quartz", 46)
        SalvageData.Add("White Sapphire", 47)
        SalvageData.Add("Yellow Garnet", 48)
        SalvageData.Add("Yellow Topaz", 49)
        SalvageData.Add("Zircon", 50)
        SalvageData.Add("Ivory", 51)
        SalvageData.Add("Leather", 52)
        SalvageData.Add("Armoredillo Hide", 53)
        SalvageData.Add("Gromnie Hide", 54)
        SalvageData.Add("Reedshark Hide", 55)
        SalvageData.Add("Metal", 56)
        SalvageData.Add("Brass", 57)
        SalvageData.Add("Bronze", 58)
        SalvageData.Add("Copper", 59)
        SalvageData.Add("Gold", 60)
        SalvageData.Add("Iron", 61)
        SalvageData.Add("Pyreal", 62)
        SalvageData.Add("Silver", 63)
        SalvageData.Add("Steel", 64)
        SalvageData.Add("Stone", 65)
        SalvageData.Add("Alabaster", 66)
        SalvageData.Add("Granite", 67)
        SalvageData.Add("Marble", 68)
        SalvageData.Add("Obsidian", 69)
        SalvageData.Add("Sandstone", 70)
        SalvageData.Add("Serpentine", 71)
        SalvageData.Add("Wood", 72)
        SalvageData.Add("Ebony", 73)
        SalvageData.Add("Mahogany", 74)
        SalvageData.Add("Oak", 75)
        SalvageData.Add("Pine", 76)
        SalvageData.Add("Teak", 77)

        ' Ids 1 to 11 in sequence, separate from EquipSkill ids; for example Two Handed Combat is
        ' 11 here but 41 there. A value from one table therefore cannot be looked up in the other.
        WeaponMasteryTypes = New NameIdList
        WeaponMasteryTypes.Add("Unarmed Combat", 1)
        WeaponMasteryTypes.Add("Sword", 2)
        WeaponMasteryTypes.Add("Axe", 3)
        WeaponMasteryTypes.Add("Mace", 4)
        WeaponMasteryTypes.Add("Spear", 5)
        WeaponMasteryTypes.Add("Dagger", 6)
        WeaponMasteryTypes.Add("Staff", 7)
        WeaponMasteryTypes.Add("Bow", 8)
        WeaponMasteryTypes.Add("Crossbow", 9)
        WeaponMasteryTypes.Add("Thrown", 10)
        WeaponMasteryTypes.Add("Two Handed Combat", 11)

        ' The only table here with an id of 0, used for the (Not Applicable) entry. The other ids
        ' count up from 1 to 6 and are not single bits, so they cannot be combined the way the
        ' RuleAppliesTo values can.
        RuleWeaponTypes = New NameIdList
        RuleWeaponTypes.Add("(Not Applicable)", 0)
        RuleWeaponTypes.Add("Missile Weapons", 1)
        RuleWeaponTypes.Add("Two Handed", 2)
        RuleWeaponTypes.Add("Heavy Weapons", 3)
        RuleWeaponTypes.Add("Light Weapons", 4)
        RuleWeaponTypes.Add("Finesse Weapons", 5)
        RuleWeaponTypes.Add("Wand staff orb", 6)

        ' Each id is a distinct power of two, so several can be Or-ed into one integer and
        ' recovered with And. MeleeWeapon 1 Or Armor 2 Or Shield 4194304 gives 4194307, and
        ' 4194307 And 2 is nonzero, showing Armor is included. Item only finds keys that were
        ' added, so GetName(4194307) returns an empty string and a combined value has to be split
        ' bit by bit first.
        RuleAppliesTo = New NameIdList
        RuleAppliesTo.Add("MeleeWeapon", 1)
        RuleAppliesTo.Add("Armor", 2)
        RuleAppliesTo.Add("Clothing", 4)
        RuleAppliesTo.Add("Jewelry", 8)
        RuleAppliesTo.Add("MissileWeapon", 256)
        RuleAppliesTo.Add("Gem", 2048)
        RuleAppliesTo.Add("Scroll", 8192)
        RuleAppliesTo.Add("Wand", 32768)
        RuleAppliesTo.Add("Shield", 4194304)
        RuleAppliesTo.Add("Trinket", 67108864)

        ' These are single-bit ids again. A combined value such as Slashing 1 Or Piercing 2 = 3
        ' has no row of its own, so GetName(3) returns an empty string.
        RuleWeaponDamageTypes = New NameIdList
        RuleWeaponDamageTypes.Add("Slashing", 1)
        RuleWeaponDamageTypes.Add("Piercing", 2)
        RuleWeaponDamageTypes.Add("Bludgeoning", 4)
        RuleWeaponDamageTypes.Add("Cold", 8)
        RuleWeaponDamageTypes.Add("Fire", 16)
        RuleWeaponDamageTypes.Add("Acid", 32)
        RuleWeaponDamageTypes.Add("Electric", 64)
        RuleWeaponDamageTypes.Add("Void", 1024)


        ' Every id is a single bit, doubling from 1. The series skips 4194304 between Sedgemail
        ' and Studded, so that bit has no name here and GetName returns an empty string for it.
        RuleArmorTypes = New NameIdList
        RuleArmorTypes.Add("Alduressa", 1)
        RuleArmorTypes.Add("Amuli", 2)
        RuleArmorTypes.Add("Celdon", 4)
        RuleArmorTypes.Add("Chainmail", 8)
        RuleArmorTypes.Add("Chiran", 16)
        RuleArmorTypes.Add("Covenant", 32)
        RuleArmorTypes.Add("Diforsa", 64)
        RuleArmorTypes.Add("Haebrean", 128)
        RuleArmorTypes.Add("Knorr", 256)
        RuleArmorTypes.Add("Koujia", 512)
        RuleArmorTypes.Add("Leather", 1024)
        RuleArmorTypes.Add("Lorica", 2048)
        RuleArmorTypes.Add("Nariyid", 4096)
        RuleArmorTypes.Add("Olthoi", 8192)
        RuleArmorTypes.Add("Olthoi Alduressa", 16384)
        RuleArmorTypes.Add("Olthoi Amuli", 32768)
        RuleArmorTypes.Add("Olthoi Celdon", 65536)
        RuleArmorTypes.Add("Olthoi Koujia", 131072)
        RuleArmorTypes.Add("Over-robe", 262144)
        RuleArmorTypes.Add("Platemail", 524288)
        RuleArmorTypes.Add("Scalemail", 1048576)
        RuleArmorTypes.Add("Sedgemail", 2097152)
        RuleArmorTypes.Add("Studded", 8388608)
        RuleArmorTypes.Add("Tenassa", 16777216)
        RuleArmorTypes.Add("Yoroi", 33554432)
        RuleArmorTypes.Add("Other", 67108864)

        ' Coverage bits start at 256 rather than 1. For example, Chest 1024 Or Abdomen 2048 gives
        ' 3072, which has no row itself and has to be tested bit by bit against these keys.
        RuleArmorCoverage = New NameIdList
        RuleArmorCoverage.Add("UpperLegs", 256)
        RuleArmorCoverage.Add("LowerLegs", 512)
        RuleArmorCoverage.Add("Chest", 1024)
        RuleArmorCoverage.Add("Abdomen", 2048)
        RuleArmorCoverage.Add("UpperArms", 4096)
        RuleArmorCoverage.Add("LowerArms", 8192)
        RuleArmorCoverage.Add("Head", 16384)
        RuleArmorCoverage.Add("Hands", 32768)
        RuleArmorCoverage.Add("Feet", 65536)

        ' Ids are added out of numeric order (31, 32, 30, 13, ...) and several names repeat under
        ' different ids, such as Weave of Light Weapons at 53, 67, 74, 75 and 79. Because the key
        ' is the id, each repeat is stored as its own row. GetName on any of those ids returns the
        ' same text, while finding an id from that name has no single answer.
        SetStrings = New NameIdList
        SetStrings.Add("Noble Relic Set", 5)
        SetStrings.Add("Ancient Relic Set", 6)
        SetStrings.Add("Relic Alduressa Set", 7)
        SetStrings.Add("Shou-jen Set", 8)
        SetStrings.Add("Empyrean Rings Set", 9)
        SetStrings.Add("Arm, Mind, Heart Set", 10)
        SetStrings.Add("Coat of the Perfect Light Set", 11)
        SetStrings.Add("Leggings of Perfect Light Set", 12)
        SetStrings.Add("Gladiatorial Clothing Set", 31)
        SetStrings.Add("Protective Clothing Set", 32)
        SetStrings.Add("Dedication Set", 30)
        SetStrings.Add("Soldier's Set", 13)
        SetStrings.Add("Adept's Set", 14)
        SetStrings.Add("Archer's Set", 15)
        SetStrings.Add("Defender's Set", 16)
        SetStrings.Add("Tinker's Set", 17)
        SetStrings.Add("Crafter's Set", 18)
        SetStrings.Add("Hearty Set", 19)
        SetStrings.Add("Dexterous Set", 20)
        SetStrings.Add("Wise Set", 21)
        SetStrings.Add("Swift Set", 22)
        SetStrings.Add("Hardenend Set", 23)
        SetStrings.Add("Reinforced Set", 24)
        SetStrings.Add("Flame Proof Set", 26)
        SetStrings.Add("Interlocking Set", 25)
        SetStrings.Add("Acid Proof Set", 27)
        SetStrings.Add("Cold Proof Set", 28)
        SetStrings.Add("Lightning Proof Set", 29)
        SetStrings.Add("Sigil of Defense Set", 35)
        SetStrings.Add("Sigil of Destruction Set", 36)
        SetStrings.Add("Sigil of Fury Set", 37)
        SetStrings.Add("Sigil of Growth Set", 38)
        SetStrings.Add("Sigil of Vigor Set", 39)
        SetStrings.Add("Weave of Alchemy", 49)
        SetStrings.Add("Weave of Arcane Lore", 50)
        SetStrings.Add("Weave of Armor Tinkering", 51)
        SetStrings.Add("Weave of Assess Person", 52)
        SetStrings.Add("Weave of Light Weapons", 53)
        SetStrings.Add("Weave of Missile Weapons", 54)
        SetStrings.Add("Weave of Cooking", 55)
        SetStrings.Add("Weave of Creature Enchantment", 56)
        SetStrings.Add("Weave of Missile Weapons", 57)
        SetStrings.Add("Weave of Finesee Weapons", 58)
        SetStrings.Add("Weave of Deception", 59)
        SetStrings.Add("Weave of Fletching", 60)
        SetStrings.Add("Weave of Healing", 61)
        SetStrings.Add("Weave of Item Enchantment", 62)
        SetStrings.Add("Weave of Item Tinkering", 63)
        SetStrings.Add("Weave of Leadership", 64)
        SetStrings.Add("Weave of Life Magic", 65)
        SetStrings.Add("Weave of Loyalty", 66)
        SetStrings.Add("Weave of Light Weapons", 67)
        SetStrings.Add("Weave of Magic Defense", 68)
        SetStrings.Add("Weave of Magic Item Tinkering", 69)
        SetStrings.Add("Weave of Mana Conversion", 70)
        SetStrings.Add("Weave of Melee Defense", 71)
        SetStrings.Add("Weave of Missile Defense", 72)
        SetStrings.Add("Weave of Salvaging", 73)
        SetStrings.Add("Weave of Light Weapons", 74)
        SetStrings.Add("Weave of Light Weapons", 75)
        SetStrings.Add("Weave of Heavy Weapons", 76)
        SetStrings.Add("Weave of Missile Weapons", 77)
        SetStrings.Add("Weave of Two Handed Combat", 78)
        SetStrings.Add("Weave of Light Weapons", 79)
        SetStrings.Add("Weave of Void Magic", 80)
        SetStrings.Add("Weave of War Magic", 81)
        SetStrings.Add("Weave of Weapon Tinkering", 82)
        SetStrings.Add("Weave of Assess Creature", 83)
        SetStrings.Add("Weave of Dirty Fighting", 84)
        SetStrings.Add("Weave of Dual Wield", 85)
        SetStrings.Add("Weave of Recklessness", 86)
        SetStrings.Add("Weave of Shield", 87)
        SetStrings.Add("Weave of Sneak Attack", 88)

        ' Penumbraen 10 is added before Empyrean 9. This order has no effect, because the
        ' Hashtable neither keeps nor reports insertion order.
        HeritageStrings = New NameIdList
        HeritageStrings.Add("Aluvian", 1)
        HeritageStrings.Add("Gharu'ndim", 2)
        HeritageStrings.Add("Sho", 3)
        HeritageStrings.Add("Viamontian", 4)
        HeritageStrings.Add("Umbraen", 5)
        HeritageStrings.Add("GearKnight", 6)
        HeritageStrings.Add("AunTumerok", 7)
        HeritageStrings.Add("Lugian", 8)
        HeritageStrings.Add("Penumbraen", 10)
        HeritageStrings.Add("Empyrean", 9)
        HeritageStrings.Add("Undead", 11)

        ' Each id is a single bit, but not every bit is used: nothing sits at 2048 or 4096, or
        ' between 8192 and 536870912. An Or-ed value such as CS 1 Or AR 4 = 5 is decoded by
        ' testing each key's bit, not by a direct lookup.
        ImbueStrings = New NameIdList
        ImbueStrings.Add("CS", 1)
        ImbueStrings.Add("CB", 2)
        ImbueStrings.Add("AR", 4)
        ImbueStrings.Add("SlashRend", 8)
        ImbueStrings.Add("PierceRend", 16)
        ImbueStrings.Add("BludgeRend", 32)
        ImbueStrings.Add("AcidRend", 64)
        ImbueStrings.Add("ColdRend", 128)
        ImbueStrings.Add("LightRend", 256)
        ImbueStrings.Add("FireRend", 512)
        ImbueStrings.Add("MeleeImbue", 1024)
        ImbueStrings.Add("Hematited", 8192)
        ImbueStrings.Add("MagicAbsorb", 536870912)

        ' Ids start at 6 and skip 8 to 13, 17, 25, 26 and 42. GetName on any skipped id returns an
        ' empty string rather than failing.
        EquipSkill = New NameIdList
        EquipSkill.Add("Melee Defense", 6)
        EquipSkill.Add("Missile Defense", 7)
        EquipSkill.Add("Arcane Lore", 14)
        EquipSkill.Add("Magic Defense", 15)
        EquipSkill.Add("Mana Conversion", 16)
        EquipSkill.Add("Item Tinkering", 18)
        EquipSkill.Add("Assess Person", 19)
        EquipSkill.Add("Deception", 20)
        EquipSkill.Add("Healing", 21)
        EquipSkill.Add("Jump", 22)
        EquipSkill.Add("Lockpick", 23)
        EquipSkill.Add("Run", 24)
        EquipSkill.Add("Assess Creature", 27)
        EquipSkill.Add("Weapon Tinkering", 28)
        EquipSkill.Add("Armor Tinkering", 29)
        EquipSkill.Add("Magic Item Tinkering", 30)
        EquipSkill.Add("Creature Enchantment", 31)
        EquipSkill.Add("Item Enchantment", 32)
        EquipSkill.Add("Life Magic", 33)
        EquipSkill.Add("War Magic", 34)
        EquipSkill.Add("Leadership", 35)
        EquipSkill.Add("Loyalty", 36)
        EquipSkill.Add("Fletching", 37)
        EquipSkill.Add("Alchemy", 38)
        EquipSkill.Add("Cooking", 39)
        EquipSkill.Add("Salvaging", 40)
        EquipSkill.Add("Two Handed Combat", 41)
        EquipSkill.Add("Void Magic", 43)
        EquipSkill.Add("Heavy Weapons", 44)
        EquipSkill.Add("Light Weapons", 45)
        EquipSkill.Add("Finesse Weapons", 46)
        EquipSkill.Add("Missile Weapons", 47)
        EquipSkill.Add("Shield", 48)
        EquipSkill.Add("Dual Wield", 49)
        EquipSkill.Add("Recklessness", 50)
        EquipSkill.Add("Sneak Attack", 51)
        EquipSkill.Add("Dirty Fighting", 52)

        ' Spell ids are not added in numeric order, and the same name can appear under several
        ' ids; Major Light Weapon Aptitude is stored at 2504, 2522, 2528, 2530 and 2533. Each is
        ' kept separately because only the id is the key. If a later Add repeated an id already
        ' present, its name would be ignored and the earlier row returned.
        SpellData = New NameIdList
        SpellData.Add("Impenetrability 6", 1486)
        SpellData.Add("Acid Bane 6", 1498)
        SpellData.Add("Bludgeon Bane 6", 1516)
        SpellData.Add("Frost Bane 6", 1528)
        SpellData.Add("Lightning Bane 6", 1540)
        SpellData.Add("Flame Bane 6", 1552)
        SpellData.Add("Blade Bane 6", 1562)
        SpellData.Add("Piercing Bane 6", 1574)

        'Level Seven Bane Spells
        SpellData.Add("Acid Bane 7", 2092)
        SpellData.Add("Blade Bane 7", 2094)
        SpellData.Add("Blood Drinker7", 2096)
        SpellData.Add("Bludgeon Bane 7", 2098)
        SpellData.Add("Defender 7", 2101)
        SpellData.Add("Flame Bane 7", 2102)
        SpellData.Add("Frost Bane 7", 2104)
        SpellData.Add("Heart Seeker 7", 2106)
        SpellData.Add("Impenetrability 7", 2108)
        SpellData.Add("Lightning Bane 7", 2110)
        SpellData.Add("Piercing Bane 7", 2113)
        SpellData.Add("Swift Killer 7", 2116)
        SpellData.Add("Hermetic Link 7", 2117)

        'Major Spells
        SpellData.Add("Major Alchemical Prowess", 2501)
        SpellData.Add("Major Arcane Prowess", 2502)
        SpellData.Add("Major Armor Tinkering Expertise", 2503)
        SpellData.Add("Major Light Weapon Aptitude", 2504)
        SpellData.Add("Major Light Weapon Aptitude", 2522)
        SpellData.Add("Major Light Weapon Aptitude", 2528)
        SpellData.Add("Major Light Weapon Aptitude", 2530)
        SpellData.Add("Major Light Weapon Aptitude", 2533)
        SpellData.Add("Major Missile Weapon Aptitude", 2505)
        SpellData.Add("Major Missile Weapon Aptitude", 2508)
        SpellData.Add("Major Missile Weapon Aptitude", 2532)
        SpellData.Add("Major Cooking Prowess", 2506)
        SpellData.Add("Major Creature Enchantment Aptitude", 2507)
        SpellData.Add("Major Finesse Weapon Aptitude", 2509)
        SpellData.Add("Major Deception Prowess", 2510)
        SpellData.Add("Major Fealty", 2511)
        SpellData.Add("Major Fletching Prowess", 2512)
        SpellData.Add("Major Healing Prowess", 2513)
        SpellData.Add("Major Impregnability", 2514)
        SpellData.Add("Major Invulnerability", 2515)
        SpellData.Add("Major Item Enchantment Aptitude", 2516)
        SpellData.Add("Major Item Tinkering Expertise", 2517)
        SpellData.Add("Major Jumping Prowess", 2518)
        SpellData.Add("Major Leadership", 2519)
        SpellData.Add("Major Life Magic Aptitude", 2520)
        SpellData.Add("Major Lockpick Prowess", 2521)
        SpellData.Add("Major Magic Item Tinkering Expertise", 2523)
        SpellData.Add("Major Magic Resistance", 2524)
        SpellData.Add("Major Mana Conversion Prowess", 2525)
        SpellData.Add("Major Monster Attunement", 2526)
        SpellData.Add("Major Person Attunement", 2527)
        SpellData.Add("Major Sprint", 2529)
        SpellData.Add("Major Heavy Weapon Aptitude", 2531)
        SpellData.Add("Major War Magic Aptitude", 2534)
        SpellData.Add("Major Weapon Tinkering Expertise", 2535)

        'Major Attributes
        SpellData.Add("Major Armor", 2571)
        SpellData.Add("Major Coordination", 2572)
        SpellData.Add("Major Endurance", 2573)
        SpellData.Add("Major Focus", 2574)
        SpellData.Add("Major Quickness", 2575)
        SpellData.Add("Major Strength", 2576)
        SpellData.Add("Major Willpower", 2577)

        'Major Bane Spells
        SpellData.Add("Major Blood Thirst", 2586)
        SpellData.Add("Major Defender", 2588)
        SpellData.Add("Major Heart Thirst", 2591)
        SpellData.Add("Major Impenetrability", 2592)
        SpellData.Add("Major Swift Hunter", 2596)

        'Major Ward Spells
        SpellData.Add("Major Acid Ward", 2609)
        SpellData.Add("Major Bludgeoning Ward", 2610)
        SpellData.Add("Major Flame Ward", 2611)
        SpellData.Add("Major Frost Ward", 2612)
        SpellData.Add("Major Piercing Ward", 2613)
        SpellData.Add("Major Slashing Ward", 2614)
        SpellData.Add("Major Storm Ward", 2615)

        'Vitals 
        SpellData.Add("Major Health Gain", 2623)
        SpellData.Add("Major Mana Gain", 2624)
        SpellData.Add("Major Stamina Gain", 2625)

        ' These three ids fall outside the surrounding numbered groups, but where a call sits in
        ' this list has no effect on how the row is stored or found.
        SpellData.Add("Major Spirit Thirst", 3250)
        SpellData.Add("Spirit Drinker 7", 3259)
        SpellData.Add("Major Salvaging Aptitude", 3834)

        'Epic
        SpellData.Add("Epic Coordination", 3963)
        SpellData.Add("Epic Focus", 3964)
        SpellData.Add("Epic Strength", 3965)
        SpellData.Add("Epic Quickness", 4019)
        SpellData.Add("Epic Deception Prowess", 4020)
        SpellData.Add("Epic Endurance", 4226)
        SpellData.Add("Epic Willpower", 4227)
        SpellData.Add("Epic Leadership", 4232)

        'Level six self spells
        SpellData.Add("Incantation of Armor Self", 4291)
        SpellData.Add("Incantation of Coordination Self", 4297)
        SpellData.Add("Incantation of Endurance Self", 4299)
        SpellData.Add("Incantation of Focus Self", 4305)
        SpellData.Add("Incantation of Quickness Self", 4319)
        SpellData.Add("Incantation of Strength Self", 4325)
        SpellData.Add("Incantation of Willpower Self", 4329)

        'Level six bane spells
        SpellData.Add("Incantation of Acid Bane", 4391)
        SpellData.Add("Incantation of Blade Bane", 4393)
        SpellData.Add("Incantation of Blood Drinker", 4395)
        SpellData.Add("Incantation of Bludgeon Bane", 4397)
        SpellData.Add("Incantation of Flame Bane", 4401)
        SpellData.Add("Incantation of Frost Bane", 4403)
        SpellData.Add("Incantation of Heart Seeker", 4405)
        SpellData.Add("Incantation of Impenetrability", 4407)
        SpellData.Add("Incantation of Lightning Bane", 4409)
        SpellData.Add("Incantation of Piercing Bane", 4412)
        SpellData.Add("Incantation of Spirit Drinker", 4414)
        SpellData.Add("Incantation of Swift Killer", 4417)
        SpellData.Add("Incantation of Hermetic Link", 4418)

        'Level six protection spells
        SpellData.Add("Incantation of Acid Protection Self", 4460)
        SpellData.Add("Incantation of Blade Protection Self", 4462)
        SpellData.Add("Incantation of Bludgeoning Protection Self", 4464)
        SpellData.Add("Incantation of Cold Protection Self", 4466)
        SpellData.Add("Incantation of Fire Protection Self", 4468)
        SpellData.Add("Incantation of Lightning Protection Self", 4470)
        SpellData.Add("Incantation of Piercing Protection Self", 4472)

        'Level Six Restoration Spells'
        SpellData.Add("Incantation of Mana Renewal Self", 4494)
        SpellData.Add("Incantation of Regeneration Self", 4496)
        SpellData.Add("Incantation of Rejuvenation Self", 4498)

        'Arcaneum
        SpellData.Add("Incantation of Arcanum Salvaging Self", 4499)
        SpellData.Add("Incantation of Nuhmudiras Wisdom", 4501)

        'Major Incantations
        SpellData.Add("Incantation of Alchemy Mastery Self", 4506)
        SpellData.Add("Incantation of Arcane Enlightenment Self", 4510)
        SpellData.Add("Incantation of Armor Tinkering Expertise Self", 4512)
        ' The capital "Of" in some of these names is stored exactly as written. Names are never
        ' normalized, so GetName returns both spellings verbatim depending on the id.
        SpellData.Add("Incantation Of Light Weapon Mastery Self", 4518)
        SpellData.Add("Incantation of Light Weapon Mastery Self", 4590)
        SpellData.Add("Incantation Of Light Weapon Mastery Self", 4614)
        SpellData.Add("Incantation Of Light Weapon Mastery Self", 4620)
        SpellData.Add("Incantation of Light Weapon Mastery Self", 4631)


        SpellData.Add("Incantation Of Missile Weapon Mastery Self", 4522)
        SpellData.Add("Incantation of Missile Weapon Mastery Self", 4534)
        SpellData.Add("Incantation of Missile Weapon Mastery Self", 4628)

        SpellData.Add("Incantation of Cooking Mastery Self", 4526)
        SpellData.Add("Incantation of Creature Enchantment Mastery Self", 4530)
        SpellData.Add("Incantation of Finesse Weapon Mastery Self", 4538)
        SpellData.Add("Incantation of Deception Mastery Self", 4542)
        SpellData.Add("Incantation of Fealty Self", 4548)
        SpellData.Add("Incantation of Fletching Mastery Self", 4552)
        SpellData.Add("Incantation of Healing Mastery Self", 4556)
        SpellData.Add("Incantation of Impregnability Self", 4558)
        SpellData.Add("Incantation of Invulnerability Self", 4560)
        SpellData.Add("Incantation of Item Enchantment Mastery Self", 4564)
        SpellData.Add("Incantation of Item Tinkering Expertise Self", 4566)
        SpellData.Add("Incantation of Jumping Mastery Self", 4572)
        SpellData.Add("Incantation of Leadership Mastery Self", 4578)
        SpellData.Add("Incantation of Life Magic Mastery Self", 4582)
        SpellData.Add("Incantation of Lockpick Mastery Self", 4586)
        SpellData.Add("Incantation of Magic Item Tinkering Expertise Self", 4592)
        SpellData.Add("Incantation of Magic Resistance Self", 4596)
        SpellData.Add("Incantation of Mana Conversion Mastery Self", 4602)
        SpellData.Add("Incantation of Monster Attunement Self", 4604)
        SpellData.Add("Incantation of Person Attunement Self", 4608)
        SpellData.Add("Incantation of Sprint Self", 4616)
        SpellData.Add("Incantation of Heavy Weapon Mastery Self", 4624)
        ' Id 4400 is added among ids in the 4500 to 4600 range. Hashtable storage makes this
        ' placement irrelevant to lookup and to the order WriteXml produces.
        SpellData.Add("Incantation of Defender", 4400)
        SpellData.Add("Incantation of War Magic Mastery Self", 4638)
        SpellData.Add("Incantation of Weapon Tinkering Expertise Self", 4640)

        SpellData.Add("Epic Blood Thirst", 4661)
        SpellData.Add("Epic Defender", 4663)
        SpellData.Add("Epic Heart Thirst", 4666)
        SpellData.Add("Epic Impenetrability", 4667)
        SpellData.Add("Epic Spirit Thirst", 4670)
        SpellData.Add("Epic Swift Hunter", 4672)

        SpellData.Add("Epic Acid Ward", 4673)
        SpellData.Add("Epic Bludgeoning Ward", 4674)
        SpellData.Add("Epic Flame Ward", 4675)
        SpellData.Add("Epic Frost Ward", 4676)
        SpellData.Add("Epic Piercing Ward", 4677)
        SpellData.Add("Epic Slashing Ward", 4678)
        SpellData.Add("Epic Storm Ward", 4679)

        SpellData.Add("Epic Health Gain", 4680)
        SpellData.Add("Epic Mana Gain", 4681)
        SpellData.Add("Epic Stamina Gain", 4682)

        SpellData.Add("Epic Alchemical Prowess", 4683)
        SpellData.Add("Epic Arcane Prowess", 4684)
        SpellData.Add("Epic Armor Tinkering Expertise", 4685)
        SpellData.Add("Epic Light Weapon Aptitude", 4686)
        ' Epic Light Weapon Aptitude repeats at 4686, 4702, 4709, 4711 and 4714, and Epic Missile
        ' Weapon Aptitude at 4687, 4690 and 4713. Each id remains a separate row with the same
        ' text.
        SpellData.Add("Epic Light Weapon Aptitude", 4702)
        SpellData.Add("Epic Light Weapon Aptitude", 4709)
        SpellData.Add("Epic Light Weapon Aptitude", 4711)
        SpellData.Add("Epic Light Weapon Aptitude", 4714)
        SpellData.Add("Epic Missile Weapon Aptitude", 4687)
        SpellData.Add("Epic Missile Weapon Aptitude", 4690)
        SpellData.Add("Epic Missile Weapon Aptitude", 4713)
        SpellData.Add("Epic Finesse Weapon Aptitude", 4691)
        SpellData.Add("Epic Cooking Prowess", 4688)
        SpellData.Add("Epic Creature Enchantment Aptitude", 4689)
        SpellData.Add("Epic Fealty", 4692)
        SpellData.Add("Epic Fletching Prowess", 4693)
        SpellData.Add("Epic Healing Prowess", 4694)
        SpellData.Add("Epic Impregnability", 4695)
        SpellData.Add("Epic Invulnerability", 4696)
        SpellData.Add("Epic Item Enchantment Aptitude", 4697)
        SpellData.Add("Epic Item Tinkering Expertise", 4698)
        SpellData.Add("Epic Jumping Prowess", 4699)
        SpellData.Add("Epic Life Magic Aptitude", 4700)
        SpellData.Add("Epic Lockpick Prowess", 4701)
        SpellData.Add("Epic Magic Item Tinkering Expertise", 4703)
        SpellData.Add("Epic Magic Resistance", 4704)
        SpellData.Add("Epic Mana Conversion Prowess", 4705)
        SpellData.Add("Epic Monster Attunement", 4706)
        SpellData.Add("Epic Person Attunement", 4707)
        SpellData.Add("Epic Salvaging Aptitude", 4708)
        SpellData.Add("Epic Sprint", 4710)
        SpellData.Add("Epic Heavy Weapon Aptitude", 4712)
        SpellData.Add("Epic War Magic Aptitude", 4715)

        SpellData.Add("Epic Armor", 4911)
        SpellData.Add("Epic Weapon Tinkering Expertise", 4912)

        SpellData.Add("Incantation of Two Handed Combat Mastery Self", 5032)
        ' This id has the same name as 4698, and ids 5068 and 5069 likewise reuse the names stored
        ' at 4566 and 2517. Each is a different key, so both rows in each pair survive.
        SpellData.Add("Epic Item Tinkering Expertise", 5033)
        SpellData.Add("Epic Two Handed Combat Aptitude", 5034)
        SpellData.Add("Incantation of Item Tinkering Expertise Self", 5068)
        SpellData.Add("Major Item Tinkering Expertise", 5069)
        SpellData.Add("Major Two Handed Combat Aptitude", 5070)
        SpellData.Add("Incantation of Void Magic Mastery Self", 5418)
        SpellData.Add("Major Void Magic Aptitude", 5428)
        SpellData.Add("Epic Void Magic Aptitude", 5429)

        SpellData.Add("Incantation of Dirty Fighting Mastery Self", 5786)
        SpellData.Add("Incantation of Dual Wield Mastery Self", 5810)
        SpellData.Add("Incantation of Recklessness Mastery Self", 5834)
        SpellData.Add("Incantation of Shield Mastery Self", 5858)
        SpellData.Add("Incantation of Sneak Attack Mastery Self", 5882)
        SpellData.Add("Major Dirty Fighting Prowess", 5888)
        SpellData.Add("Major Dual Wield Aptitude", 5889)
        SpellData.Add("Major Recklessness Prowess", 5890)
        SpellData.Add("Major Shield Aptitude", 5891)
        SpellData.Add("Major Sneak Attack Prowess", 5892)
        SpellData.Add("Epic Dirty Fighting Prowess", 5893)
        SpellData.Add("Epic Dual Wield Aptitude", 5894)
        SpellData.Add("Epic Recklessness Prowess", 5895)
        SpellData.Add("Epic Shield Aptitude", 5896)
        SpellData.Add("Epic Sneak Attack Prowess", 5897)

        'Aug spells
        SpellData.Add("Major Hermetic Link", 3200)

        'Legendary Stuff
        SpellData.Add("Legendary Weapon Tinkering Expertise", 6039)
        ' The ids from 6039 to 6107 run without gaps, one row each, with the two Hermetic Link
        ' rows at 6086 and 6087 in the middle of the range.
        SpellData.Add("Legendary Alchemical Prowess", 6040)
        SpellData.Add("Legendary Arcane Prowess", 6041)
        SpellData.Add("Legendary Armor Tinkering Expertise", 6042)
        SpellData.Add("Legendary Light Weapon Aptitude", 6043)
        SpellData.Add("Legendary Missile Weapon Aptitude", 6044)
        SpellData.Add("Legendary Cooking Prowess", 6045)
        SpellData.Add("Legendary Creature Enchantment Aptitude", 6046)
        SpellData.Add("Legendary Finesse Weapon Aptitude", 6047)
        SpellData.Add("Legendary Deception Prowess", 6048)
        SpellData.Add("Legendary Dirty Fighting Prowess", 6049)
        SpellData.Add("Legendary Dual Wield Aptitude", 6050)
        SpellData.Add("Legendary Fealty", 6051)
        SpellData.Add("Legendary Fletching Prowess", 6052)
        SpellData.Add("Legendary Healing Prowess", 6053)
        SpellData.Add("Legendary Impregnability", 6054)
        SpellData.Add("Legendary Invulnerability", 6055)
        SpellData.Add("Legendary Item Enchantment Aptitude", 6056)
        SpellData.Add("Legendary Item Tinkering Expertise", 6057)
        SpellData.Add("Legendary Jumping Prowess", 6058)
        SpellData.Add("Legendary Leadership", 6059)
        SpellData.Add("Legendary Life Magic Aptitude", 6060)
        SpellData.Add("Legendary Lockpick Prowess", 6061)
        SpellData.Add("Legendary Magic Item Tinkering Expertise", 6062)
        SpellData.Add("Legendary Magic Resistance", 6063)
        SpellData.Add("Legendary Mana Conversion Prowess", 6064)
        SpellData.Add("Legendary Monster Attunement", 6065)
        SpellData.Add("Legendary Person Attunement", 6066)
        SpellData.Add("Legendary Recklessness Prowess", 6067)
        SpellData.Add("Legendary Salvaging Aptitude", 6068)
        SpellData.Add("Legendary Shield Aptitude", 6069)
        SpellData.Add("Legendary Sneak Attack Prowess", 6070)
        SpellData.Add("Legendary Sprint", 6071)
        SpellData.Add("Legendary Heavy Weapon Aptitude", 6072)
        SpellData.Add("Legendary Two Handed Combat Aptitude", 6073)
        SpellData.Add("Legendary Void Magic Aptitude", 6074)
        SpellData.Add("Legendary War Magic Aptitude", 6075)

        SpellData.Add("Legendary Stamina Gain", 6076)
        SpellData.Add("Legendary Health Gain", 6077)
        SpellData.Add("Legendary Mana Gain", 6078)

        SpellData.Add("Legendary Storm Ward", 6079)
        SpellData.Add("Legendary Acid Ward", 6080)
        SpellData.Add("Legendary Bludgeoning Ward", 6081)
        SpellData.Add("Legendary Flame Ward", 6082)
        SpellData.Add("Legendary Frost Ward", 6083)
        SpellData.Add("Legendary Piercing Ward", 6084)
        SpellData.Add("Legendary Slashing Ward", 6085)

        ' Id 6086 is named Epic although it sits inside the Legendary range. Nothing here checks
        ' names against id ranges.
        SpellData.Add("Epic Hermetic Link", 6086)
        SpellData.Add("Legendary Hermetic Link", 6087)

        SpellData.Add("Legendary Acid Bane", 6088)
        SpellData.Add("Legendary Blood Thirst", 6089)
        SpellData.Add("Legendary Bludgeoning Bane", 6090)
        SpellData.Add("Legendary Defender", 6091)
        SpellData.Add("Legendary Flame Bane", 6092)
        SpellData.Add("Legendary Frost Bane", 6093)
        SpellData.Add("Legendary Heart Thirst", 6094)
        SpellData.Add("Legendary Impenetrability", 6095)
        SpellData.Add("Legendary Piercing Bane", 6096)
        SpellData.Add("Legendary Slashing Bane", 6097)
        SpellData.Add("Legendary Spirit Thirst", 6098)
        SpellData.Add("Legendary Storm Bane", 6099)
        SpellData.Add("Legendary Swift Hunter", 6100)

        SpellData.Add("Legendary Willpower", 6101)
        SpellData.Add("Legendary Armor", 6102)
        SpellData.Add("Legendary Coordination", 6103)
        SpellData.Add("Legendary Endurance", 6104)
        SpellData.Add("Legendary Focus", 6105)
        SpellData.Add("Legendary Quickness", 6106)
        SpellData.Add("Legendary Strength", 6107)

        ' These are the highest ids in SpellData. Like every other row built by defaultfill, they
        ' are stored with Flags left at 0, because Add never sets it.
        SpellData.Add("Summoning Mastery Self 7", 6122)
        SpellData.Add("Incantation of Summoning Mastery Self", 6123)
        SpellData.Add("Epic Summoning Prowess", 6124)
        SpellData.Add("Legendary Summoning Prowess", 6125)
        SpellData.Add("Major Summoning Prowess", 6126)
    End Sub


    ''' <summary>
    ''' One table row: name is the display text and Id is the key it is stored under in NameIdList.
    ''' Flags is never set by NameIdList.Add, so rows built by defaultfill carry 0. Because it is a
    ''' public field, XmlSerializer still writes and reads it together with the other two, so a
    ''' value loaded from XML is kept.
    ''' </summary>
    Public Class NameId
        Public name As String
        Public Id As Integer
        Public Flags As Integer
    End Class

    ''' <summary>
    ''' Stores NameId rows in DictionaryBase's Hashtable, with the Id as key and the row as value.
    ''' Add, Item, Remove and ContainsKey work directly on InnerHashtable, while ReadXml inserts
    ''' through the Dictionary wrapper. As a result, a repeated id is skipped silently by Add but
    ''' raises an exception during ReadXml.
    ''' </summary>
    Public Class NameIdList
        Inherits DictionaryBase
        Implements IXmlSerializable
        ''' <summary>
        ''' Cached XmlSerializer for NameId, created on first use by Serializer. It is built once
        ''' per list and reused for every element that ReadXml and WriteXml handle.
        ''' </summary>
        Private xmler As System.Xml.Serialization.XmlSerializer

        ''' <summary>
        ''' XmlSerializer needs this parameterless constructor to create the list before calling
        ''' ReadXml. It leaves the Hashtable empty.
        ''' </summary>
        Public Sub New()

        End Sub

        ''' <summary>
        ''' Shadows the inherited method so that For Each over a variable typed as NameIdList yields
        ''' NameId values instead of DictionaryEntry pairs. The shadowing applies only through this
        ''' type: enumerating through DictionaryBase or IEnumerable still yields DictionaryEntry.
        ''' Rows come out in Hashtable order, not in the order of Add calls.
        ''' </summary>
        Public Shadows Function GetEnumerator() As IEnumerator
            Return InnerHashtable.Values.GetEnumerator()
        End Function

        ''' <summary>
        ''' Removing an id that is not present leaves the table unchanged and raises no error, as
        ''' Hashtable.Remove does.
        ''' </summary>
        Public Sub Remove(ByVal Id As Integer)
            InnerHashtable.Remove(Id)
        End Sub

        ''' <summary>
        ''' Tests by id only. Two rows with the same name but different ids are both present, so
        ''' this cannot tell whether a given name exists.
        ''' </summary>
        Public Function ContainsKey(ByVal Id As Integer) As Boolean
            Return InnerHashtable.ContainsKey(Id)
        End Function

        ''' <summary>
        ''' The Hashtable indexer returns Nothing for a missing key instead of throwing, so this
        ''' property yields Nothing for an unknown id. The Object it returns is converted to NameId
        ''' on the way out.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal Id As Integer) As NameId
            Get
                Return InnerHashtable.Item(Id)
            End Get
        End Property

        ''' <summary>
        ''' Relies on Item returning Nothing for an unknown id and turns that into String.Empty. On
        ''' SalvageData, GetName(20) gives "Diamond" and GetName(0) gives an empty string. A row
        ''' whose name field is Nothing still returns Nothing, not String.Empty.
        ''' </summary>
        Public Function GetName(ByVal Id As Integer) As String
            Dim nid As NameId = Me.Item(Id)
            If Not nid Is Nothing Then
                Return nid.name
            End If
            Return String.Empty
        End Function

        ''' <summary>
        ''' Inserts only when the id is new. On a repeated id, the existing row is kept unchanged,
        ''' the name argument is dropped, and that existing row is returned. So Add("A", 5) followed
        ''' by Add("B", 5) leaves one row named A, and both calls return the same object. The
        ''' returned row can then be changed in place, for example to set Flags.
        ''' </summary>
        Public Function Add(ByVal name As String, ByVal Id As Integer) As NameId
            If Not InnerHashtable.ContainsKey(Id) Then

                Dim nid As New NameId
                nid.name = name
                nid.Id = Id
                InnerHashtable.Add(Id, nid)

            End If
            ' Looking the row up again, rather than returning nid, gives one return path for both
            ' new and repeated ids.
            Return InnerHashtable.Item(Id)
        End Function

        ''' <summary>
        ''' Builds the serializer lazily the first time ReadXml or WriteXml needs it. Its root
        ''' element name defaults to the type name NameId, which is the name ReadXml checks for when
        ''' deciding whether a child is a row.
        ''' </summary>
        Protected ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
            Get
                If xmler Is Nothing Then
                    xmler = New System.Xml.Serialization.XmlSerializer(GetType(NameId))
                End If
                Return xmler
            End Get
        End Property

        ''' <summary>
        ''' No schema is supplied for the list; returning Nothing is what IXmlSerializable expects
        ''' from this method.
        ''' </summary>
        Public Function GetSchema() As System.Xml.Schema.XmlSchema Implements System.Xml.Serialization.IXmlSerializable.GetSchema
            Return Nothing
        End Function

        ''' <summary>
        ''' Called by XmlSerializer with the reader positioned on the list's own start element. An
        ''' empty element is consumed by a single Read and leaves the list unchanged. Otherwise the
        ''' start tag is skipped, each NameId child is deserialized and stored under its Id, and the
        ''' loop stops at the first node with another name. That node must then be the list's end
        ''' tag for ReadEndElement to succeed.
        ''' </summary>
        Public Sub ReadXml(ByVal reader As System.Xml.XmlReader) Implements System.Xml.Serialization.IXmlSerializable.ReadXml
            If reader.IsEmptyElement Then
                reader.Read()
                Exit Sub
            End If
            reader.Read()
            ' MoveToContent skips whitespace and comments, so the Name check below sees either the
            ' first child element or the end tag.
            reader.MoveToContent()
            Do Until reader.EOF
                ' Any other name, including the list's own end tag, ends the loop. An unrelated
                ' element here would leave the reader off the end tag, and ReadEndElement would
                ' then throw an XmlException.
                If reader.Name = "NameId" Then
                    ' Deserialize reads the whole NameId element, including its name, Id and Flags
                    ' children, and leaves the reader on the node that follows it.
                    Dim nid As NameId = Serializer.Deserialize(reader)

                    ' Inserting through Dictionary uses IDictionary.Add, which raises
                    ' ArgumentException if the same id occurs twice in the XML. The Add method
                    ' above would instead keep the first row silently.
                    Dictionary.Add(nid.Id, nid)
                    ' Needed after each element to skip whitespace, so the next Name check lands
                    ' on an element or the end tag.
                    reader.MoveToContent()
                Else
                    Exit Do
                End If
            Loop
            ' Consumes the list's closing tag, so the caller's reader resumes at the next sibling
            ' element.
            reader.ReadEndElement()
        End Sub

        ''' <summary>
        ''' Writes each row as a NameId element inside the wrapper element that XmlSerializer has
        ''' already opened for the field; the caller closes that wrapper. Element order follows the
        ''' Hashtable's key order, so the output need not match the order of Add calls. ReadXml does
        ''' not depend on that order.
        ''' </summary>
        Public Sub WriteXml(ByVal writer As System.Xml.XmlWriter) Implements System.Xml.Serialization.IXmlSerializable.WriteXml
            For Each key As Integer In Dictionary.Keys
                ' Serializing into the open writer produces one complete NameId element per key,
                ' with name, Id and Flags as child elements, which is the shape ReadXml expects.
                Serializer.Serialize(writer, Dictionary.Item(key))
            Next
        End Sub

    End Class

End Class
